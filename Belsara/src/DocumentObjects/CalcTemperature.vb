' Computes moist-air values from temperatures. GetRH turns dry-bulb and wet-bulb temperatures into
' relative humidity, and GetWB turns dry bulb and relative humidity into a wet-bulb temperature.
' Inputs are shifted by _absoluteZero on entry and the result is shifted back. The private
' routines pass values through instance fields instead of parameters: A is the temperature being
' evaluated, DB_PWS leaves PWSF, and DB_PWF leaves PWF. Each call overwrites these shared fields,
' so calls on one instance must not overlap.
Namespace DocumentObjects
    Friend Class CalcTemperature

        Private Const SHF As Integer = 1

        ''' <summary>
        ''' Offset added to every input temperature and removed from the wet-bulb result. All
        ''' internal temperatures, including DPF, are on this shifted scale.
        ''' </summary>
        Private _absoluteZero As Double = 273

        Private _db As Double = 0       '乾球温度
        Private _wb As Double = 0       '湿球温度
        Private _rh As Double = 0       '相対湿度

        ''' <summary>
        ''' Input temperature read by DB_PWS; every caller sets it before calling DB_PWS or DB_PWF.
        ''' </summary>
        Private A As Double = 0
        Private PW As Double = 0
        Private PWF As Double = 0
        Private PWD As Double = 0
        Private PWSF As Double = 0
        Private x As Double = 0
        Private B As Double = 0
        Private C As Double = 0
        Private D As Double = 0
        Private E As Double = 0
        Private F As Double = 0
        Private PWS As Double = 0
        Private XS As Double = 0
        Private HA As Double = 0
        Private HB As Double = 0
        Private X9 As Double = 0
        Private LoopSW1 As Integer = 0
        Private PWH As Double = 0
        Private WBH As Double = 0
        Private y As Double = 0
        Private DPF As Double = 0
        Private LoopSW2 As Integer = 0
        Private DELPW As Double = 0
        Private DPH As Double = 0
        Private DELT As Double = 0

        Public Sub New()

        End Sub

        Public Function GetWB(ByVal DB As Double, ByVal WB As Double, ByVal RH As Double) As Double

            Me._db = DB + Me._absoluteZero
            Me._wb = WB + Me._absoluteZero
            Me._rh = RH

            Me.A = Me._db
            Me.DB_PWF()
            ' Scales the dry-bulb PWSF by the RH percentage, so RH 50 halves it.
            Me.PW = Me.PWSF * (0.01 * Me._rh)
            Me.PWD = Me.PW

            ' Guards the division when PW equals 760. x carries PW into DB_WB, which turns it back
            ' into PWD.
            If (760 - Me.PW = 0) Then
                Me.x = 0
            Else
                Me.x = 0.622 * Me.PW / (760 - Me.PW)
            End If

            Me.DB_WB()
            Me.DEW_Point()

            Return (Me._wb - Me._absoluteZero)
        End Function

        Public Function GetRH(ByVal DB As Double, ByVal WB As Double) As Double

            Me._db = DB + Me._absoluteZero
            Me._wb = WB + Me._absoluteZero

            ' The first pass evaluates at the wet bulb to get PWF. It is saved in PW before the
            ' second DB_PWF call overwrites PWF.
            Me.A = Me._wb
            Me.DB_PWF()
            Me.PW = Me.PWF
            Me.PWD = Me.PW

            ' The second pass at the dry bulb gives PWSF, so RH is PW divided by PWSF times 100. A
            ' zero PWSF yields 0 instead of a division.
            Me.A = Me._db
            Me.DB_PWF()

            If (Me.PWSF = 0) Then
                Me._rh = 0
            Else
                Me._rh = Me.PW / Me.PWSF * 100
                If Me._rh > Double.MaxValue Then
                    Me._rh = Double.MaxValue
                End If
            End If

            Return Me._rh
        End Function

        Private Sub DB_PWS()

            '　 DB_PWS  DRY BULB  ----- SATURATION VAPOR PRESSURE

            If (Me.A = 0) Then
                Me.B = 0
            Else
                ' The A = 0 guards keep B, C and E from dividing by zero; D has no division. PWSF
                ' is then 760 times ten to the power F.
                Me.B = -7.9 * (373 / Me.A - 1)
            End If

            If (Me.A = 0) Then
                Me.C = 0
            Else
                Me.C = 5.028 * (Math.Log(373 / Me.A) / Math.Log(10))
            End If

            Me.D = -0.000000138 * (Math.Pow(10, (11.344 * (1 - Me.A / 373))) - 1)

            If (Me.A = 0) Then
                Me.E = 0
            Else
                Me.E = 0.00813 * (Math.Pow(10, (-3.491 * (373 / Me.A - 1))) - 1)
            End If

            Me.F = Me.B + Me.C + Me.D + Me.E

            Me.PWSF = 760 * Math.Pow(10, Me.F)

        End Sub

        Private Sub DB_PWF()

            '　 DB_PWF  DRY BULB --- FICTITIOUS VAPOR PRESSURE
            Me.DB_PWS()

            Me.PWS = Me.PWSF

            If (760 - Me.PWS = 0) Then
                Me.XS = 0
            Else
                Me.XS = 0.622 * Me.PWS / (760 - Me.PWS)
            End If

            ' HA and HB read the _db and _wb fields, not A, so this correction follows the current
            ' gap between dry bulb and wet bulb whatever temperature A holds.
            Me.HA = (0.24 + 0.441 * Me.XS) * (Me._db - Me._wb)
            Me.HB = 597.3 + 0.441 * (Me._db - Me._wb)

            ' Applied only when the wet bulb is below zero on the unshifted scale.
            If (Me._wb - Me._absoluteZero < 0) Then
                Me.HB = Me.HB + 79.7 + 0.5 * (Me._wb - Me._absoluteZero)
            End If

            If (Me.HB = 0) Then
                Me.X9 = 0
            Else
                Me.X9 = Me.XS - Me.HA / Me.HB
                If Me.X9 < 0 Then
                    Me.X9 = 0
                End If
            End If

            If (0.622 + Me.X9 = 0) Then
                Me.PWF = 0
            Else
                Me.PWF = 760 * Me.X9 / (0.622 + Me.X9)
            End If

        End Sub

        Private Sub DB_WB()

            '　 DB_WB  DRY BULB  ----- WET BULB

            If (0.622 + Me.x = 0) Then
                Me.PWD = 0
            Else
                Me.PWD = 760 * Me.x / (0.622 + Me.x)
            End If

            '　 未知WBに対し PWD-PWF <= 0 の判定ループ

            Me._wb = Me._db

            ' Steps _wb down one degree at a time from the dry bulb while PWF at that wet bulb is
            ' above PWD. It stops on an exact match or at the first step where PWF falls below
            ' PWD.
            Do
                Me.LoopSW1 = 0
                Me.DB_PWF()
                ' PWH keeps the previous step's pressure for the interpolation. On the first pass
                ' it is the PW left by GetWB.
                Me.PWH = Me.PW
                Me.PW = Me.PWF

                If (Me.PW = Me.PWD) Then
                Else
                    If (Me.PW > Me.PWD) Then
                        Me._wb = Me._wb - 1
                        Me.A = Me._wb
                        Me.LoopSW1 = 1
                    Else

                        '　 PWD-PWF <= 0 の WB値から補完計算により 露点温度算出
                        Me.WBH = Me._wb + 1

                        If (Me.PWH - Me.PW = 0) Then
                            Me.y = 0
                        Else
                            ' Interpolates linearly between this wet bulb and the one a degree
                            ' above. Example: PWF 16 at 292, PWF 17 at 293 and PWD 16.4 give y =
                            ' 0.4 and a result of 292.4.
                            Me.y = (Me.PWD - Me.PW) / (Me.PWH - Me.PW)
                        End If


                        Me._wb = Me.WBH - 1 + Me.y

                    End If
                End If
            Loop While (Me.LoopSW1 = 1)

        End Sub

        Private Sub DEW_Point()
            '　 ＤＥＷ温度計算

            '　 サイクロ線図読みにて求めた未知ＰＷ（ＰＷＤ）に対し
            '  　　ＰＷＤ-ＰＷＦ<０の条件で求められる   ＤＰＦの値を求める
            '　  万一ＤＰＦ=-1000を超えた場合は、突如-100とする
            Me.A = Me._db
            ' The dew-point search starts at the dry bulb and lowers DPF by one degree per pass. A
            ' is kept equal to DPF so that DB_PWF evaluates the new point.
            Me.DPF = Me._db

            If (0.622 + Me.x = 0) Then
                Me.PWD = 0
            Else
                Me.PWD = 760 * Me.x / (0.622 + Me.x)
            End If

            Do
                Me.LoopSW2 = 0
                Me.DB_PWF()
                Me.PWS = Me.PWSF

                If (Me.PWD - Me.PWS = 0) Then
                    Me.DPF = Me.PWD
                Else
                    Me.DELTA_PW()

                    If (Me.PWD - Me.DELPW - Me.PWS <= 0) Then
                        Me.DPF = Me.DPF - 1
                        ' Ends the search once DPF goes below -100 on the shifted scale, fixing it
                        ' at -100.
                        If (Me.DPF + 100 >= 0) Then
                            Me.A = Me.DPF
                            Me.LoopSW2 = 1
                        Else
                            Me.DPF = -100
                        End If
                    Else

                        '　 ＰＷＤ-ＰＷＦ<０の条件からＤＰＦを補完方式計算してを
                        Me.DPH = Me.DPF + 1
                        ' Takes the saturation pressure one degree above as PWH, then interpolates
                        ' DPF between the two points in the same way as DB_WB.
                        Me.A = Me.DPH
                        Me.DB_PWS()
                        Me.PWH = Me.PWSF
                        Me.DELTA_PW()

                        If (Me.PWH - Me.PWS = 0) Then
                            Me.y = 0
                        Else
                            Me.y = (Me.PWD - Me.DELPW - Me.PWS) / (Me.PWH - Me.PWS)
                        End If

                        Me.DPF = Me.DPH - 1 + Me.y
                    End If
                End If

            Loop While (Me.LoopSW2 = 1)

        End Sub

        Private Sub DELTA_PW()

            Me.DELT = Me._db - Me.A

            If (597.3 + 0.441 * Me.DELT = 0) Then
                Me.x = 0
            Else
                Me.x = 0.24 * Me.DELT * 0 / (597.3 + 0.441 * Me.DELT) / CalcTemperature.SHF
            End If

            If (0.622 + Me.x = 0) Then
                Me.DELPW = 0
            Else
                Me.DELPW = 760 * Me.x / (0.622 + Me.x)
            End If

        End Sub

    End Class
End Namespace
