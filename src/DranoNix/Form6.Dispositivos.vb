''' <summary>
''' Boundary conditions of the protection devices (node types 1 to 6 and 10 to 12), all in SI.
''' Contract of every device model: at one head hp the pipe ends of node i bring sc - hp * sb
''' (Extremos, see CondicionNudo); each H... function takes sc and sb, returns the node head for
''' the new time step and advances the device state, kept per node in the arrays below. Each
''' Iniciar... routine takes its data as arguments in SI (not from ee), so that the pump types with
''' a device (17 to 24) can give their own slots; the arrays are sized by NudoDispositivo.
''' </summary>
Partial Class Form6

    ' Atmospheric pressure head (m of water) and air to water density ratio.
    Private Const hatm As Double = 10.33
    Private Const raire As Double = 0.0012

    ' Device state per node: area of the vessel, tower or tank (m2), area and length of the
    ' connection, loss coefficients (s2/m5) into and out of the device, bottom and top elevation,
    ' water level, air volume (m3), p.V^n constant, exponent, flow into the device (m3/s), water
    ' volume of a tank, length of a lying tank (0 for an upright one).
    Private darea(), dacon(), dlcon(), dkent(), dksal(), dfondo(), dtecho(), dnivel() As Double
    Private daire(), dcte(), dexpo(), dqdis(), dvol(), dlar() As Double
    ' Air valves: orifice coefficient ka (Hp = zn -+ ka.Qa^2), air kept or let out. Relief valves:
    ' count, opening and full-open pressure (m), full-open flow per valve (m3/s).
    Private dka() As Double
    Private dretiene() As Boolean
    Private dnum(), dp1(), dp2(), dqf() As Double

    ''' <summary>
    ''' Types 1 to 6 and 10 to 12 (CondicionNudo's contract). While inicio is True it reads the
    ''' node's data from ee: diameters in mm and the relief flow ee(j+4) in l/s, which cu leaves as
    ''' they are, are turned to m and m3/s here.
    ''' </summary>
    Private Sub NudoDispositivo(ByVal i As Integer, ByRef hp As Single, ByRef qx As Single)
        Dim j As Integer = ijoe(i)
        If inicio Then
            If darea Is Nothing Then
                ReDim darea(cnudo), dacon(cnudo), dlcon(cnudo), dkent(cnudo), dksal(cnudo), dfondo(cnudo)
                ReDim dtecho(cnudo), dnivel(cnudo), daire(cnudo), dcte(cnudo), dexpo(cnudo), dqdis(cnudo)
                ReDim dvol(cnudo), dlar(cnudo), dka(cnudo), dretiene(cnudo), dnum(cnudo), dp1(cnudo), dp2(cnudo), dqf(cnudo)
            End If
            Select Case tnudo(i)
                Case 1
                    IniciarCamara(i, ee(j + 18), ee(j + 1) / 1000, ee(j + 2) / 1000, ee(j + 36), ee(j + 3), ee(j + 4), ee(j + 23), ee(j + 5), ee(j + 6), ee(j + 8), hn(i))
                Case 2
                    IniciarCamara(i, 1, ee(j + 1) / 1000, ee(j + 2) / 1000, ee(j + 36), ee(j + 3), 0, hn(i), ee(j + 5), ee(j + 6), 0, hn(i))
                Case 3
                    IniciarTanque(i, ee(j + 1) / 1000, ee(j + 2) / 1000, ee(j + 3), ee(j + 12), 0, 0, 0)
                Case 4
                    IniciarTanque(i, ee(j + 1) / 1000, ee(j + 2) / 1000, ee(j + 3), ee(j + 3) + ee(j + 1) / 1000, ee(j + 4), ee(j + 5), ee(j + 6) / 1000)
                Case 5, 6
                    IniciarVentosa(i, ee(j + 1), ee(j + 2) / 1000, tnudo(i) = 6)
                Case 10, 11, 12
                    IniciarAliviadora(i, ee(j + 1), ee(j + 2), ee(j + 3), ee(j + 4) / 1000)
            End Select
            hp = hn(i)
            qx = 0
            Igualar(hp)
            Exit Sub
        End If
        Select Case tnudo(i)
            Case 1, 2
                hp = HCamara(i, sc, sb)
            Case 3, 4
                hp = HTanque(i, sc, sb)
            Case 5, 6
                hp = HVentosa(i, sc, sb)
            Case 10, 11, 12
                hp = HAliviadora(i, sc, sb)
        End Select
        qx = sc - hp * sb
        Igualar(hp)
    End Sub

    ''' <summary>
    ''' Air vessel (count n > 0, techo above nivel) or surge tower (techo = 0): diameters dv and dc
    ''' of one vessel and its connection (m), connection length lc, bottom and top elevation, water
    ''' level, loss coefficients of one connection, exponent of p.V^n = constant.
    ''' </summary>
    Sub IniciarCamara(ByVal i As Integer, ByVal n As Single, ByVal dv As Single, ByVal dc As Single, ByVal lc As Single, _
                      ByVal fondo As Single, ByVal techo As Single, ByVal nivel As Single, ByVal kent As Single, _
                      ByVal ksal As Single, ByVal expo As Single, ByVal h0 As Single)
        darea(i) = n * Math.PI * dv ^ 2 / 4
        dacon(i) = n * Math.PI * dc ^ 2 / 4
        dlcon(i) = lc
        ' n connections in parallel carry Q / n each.
        dkent(i) = kent / n ^ 2
        dksal(i) = ksal / n ^ 2
        dfondo(i) = fondo
        dtecho(i) = techo
        ' A tower whose bottom stands above the node head starts empty.
        dnivel(i) = Math.Max(nivel, fondo)
        dexpo(i) = expo
        dqdis(i) = 0
        daire(i) = 0
        If techo <> 0 And techo > nivel Then
            ' Air at rest: its gauge head is the node head less the water level.
            daire(i) = darea(i) * (techo - nivel)
            dcte(i) = (h0 - nivel + hatm) * daire(i) ^ expo
        End If
    End Sub

    ''' <summary>
    ''' Head at the foot of the connection when the flow into the vessel or tower is q over the step
    ''' (trapezoidal level, loss, inertia of the connection). Sets nivel and aire to the new state.
    ''' </summary>
    Private Function HPieCamara(ByVal i As Integer, ByVal q As Double, ByRef nivel As Double, ByRef aire As Double) As Double
        Dim hw, k As Double
        nivel = dnivel(i) + 0.5 * dt * (dqdis(i) + q) / darea(i)
        hw = nivel
        aire = 0
        If daire(i) > 0 Then
            aire = darea(i) * (dtecho(i) - nivel)
            If aire <= 0 Then Return 1.0E+30
            hw = nivel + dcte(i) / aire ^ dexpo(i) - hatm
        End If
        k = dkent(i)
        If q < 0 Then k = dksal(i)
        hw = hw + k * q * Math.Abs(q)
        If dlcon(i) > 0 And dacon(i) > 0 Then hw = hw + dlcon(i) / (g * dacon(i)) * (q - dqdis(i)) / dt
        Return hw
    End Function

    ''' <summary>
    ''' Node with an air vessel or surge tower. Finds the flow q into it for which the node head
    ''' (sc - q) / sb equals the head at the foot of the connection. An empty vessel or tower gives
    ''' no more water than it holds.
    ''' </summary>
    Function HCamara(ByVal i As Integer, ByVal sc As Double, ByVal sb As Double) As Double
        Dim lo, hi, q, qmin, paso, nivel, aire As Double
        Dim it As Integer
        ' No vessel or tower area (diameter or count left at 0): nothing is stored.
        If darea(i) = 0 Then Return sc / sb
        ' Flow that takes the level down to the bottom in this step.
        qmin = 2 * darea(i) * (dfondo(i) - dnivel(i)) / dt - dqdis(i)
        paso = Math.Abs(dqdis(i)) + 0.001
        lo = Math.Max(dqdis(i), qmin)
        hi = lo
        ' The head balance sc - sb.Hp - q falls as q grows: bracket its root, then halve.
        If sc - sb * HPieCamara(i, lo, nivel, aire) - lo < 0 Then
            Do While lo > qmin And sc - sb * HPieCamara(i, lo, nivel, aire) - lo < 0
                hi = lo
                lo = Math.Max(lo - paso, qmin)
                paso = 2 * paso
            Loop
            If sc - sb * HPieCamara(i, lo, nivel, aire) - lo < 0 Then hi = lo
        Else
            Do
                hi = hi + paso
                paso = 2 * paso
            Loop Until sc - sb * HPieCamara(i, hi, nivel, aire) - hi < 0
        End If
        For it = 1 To 60
            q = 0.5 * (lo + hi)
            If sc - sb * HPieCamara(i, q, nivel, aire) - q >= 0 Then lo = q Else hi = q
        Next it
        q = 0.5 * (lo + hi)
        HPieCamara(i, q, nivel, aire)
        dnivel(i) = nivel
        dqdis(i) = q
        Return (sc - q) / sb
    End Function

    ''' <summary>
    ''' Feed tank with a check valve: diameters of the tank and connection, bottom, initial water
    ''' level. A closed tank (lar > 0) is a lying cylinder of length lar that starts full and lets
    ''' air in through nv orifices of diameter dor.
    ''' </summary>
    Sub IniciarTanque(ByVal i As Integer, ByVal dtq As Single, ByVal dc As Single, ByVal fondo As Single, ByVal nivel As Single, _
                      ByVal lar As Single, ByVal nv As Single, ByVal dor As Single)
        dfondo(i) = fondo
        dnivel(i) = nivel
        dlar(i) = lar
        darea(i) = Math.PI * dtq ^ 2 / 4
        ' Velocity head lost in the connection; air valves add the air's orifice head, in water.
        dka(i) = 1 / (2 * g * (Math.PI * dc ^ 2 / 4) ^ 2)
        If lar > 0 Then
            dka(i) = dka(i) + raire / (2 * g * (nv * Math.PI * dor ^ 2 / 4) ^ 2)
            dtecho(i) = fondo + dtq
            dvol(i) = darea(i) * lar
        Else
            dvol(i) = darea(i) * (nivel - fondo)
        End If
        daire(i) = 0
    End Sub

    ''' <summary>
    ''' Node with a feed tank: closed valve while the node head stays at or above the water level,
    ''' else the tank feeds q with Hp = nivel - ka.q^2, until it is empty.
    ''' </summary>
    Function HTanque(ByVal i As Integer, ByVal sc As Double, ByVal sb As Double) As Double
        Dim r, q, lo, hi, v As Double
        Dim it As Integer
        r = sb * dnivel(i) - sc
        If r <= 0 Or dvol(i) <= 0 Then Return sc / sb
        q = 2 * r / (1 + Math.Sqrt(1 + 4 * sb * dka(i) * r))
        If q * dt > dvol(i) Then q = dvol(i) / dt
        dvol(i) = dvol(i) - q * dt
        daire(i) = daire(i) + q * dt
        If dlar(i) > 0 Then
            ' Level of a lying cylinder holding dvol: bisection on the segment area.
            lo = 0
            hi = 1
            For it = 1 To 40
                v = 0.5 * (lo + hi)
                If (Math.Acos(1 - 2 * v) - (1 - 2 * v) * Math.Sqrt(1 - (1 - 2 * v) ^ 2)) / Math.PI * darea(i) * dlar(i) < dvol(i) Then lo = v Else hi = v
            Next it
            dnivel(i) = dfondo(i) + (dtecho(i) - dfondo(i)) * 0.5 * (lo + hi)
            If q > qvmaxn(i) Then qvmaxn(i) = q
            If daire(i) > vmaxn(i) Then vmaxn(i) = daire(i)
        Else
            dnivel(i) = dfondo(i) + dvol(i) / darea(i)
        End If
        Return (sc + q) / sb
    End Function

    ''' <summary>
    ''' Air valve: n orifices of diameter dor; retiene keeps the air that came in (type 6).
    ''' </summary>
    Sub IniciarVentosa(ByVal i As Integer, ByVal n As Single, ByVal dor As Single, ByVal retiene As Boolean)
        dka(i) = 0
        If n * dor > 0 Then dka(i) = raire / (2 * g * (n * Math.PI * dor ^ 2 / 4) ^ 2)
        dretiene(i) = retiene
        daire(i) = 0
        dvol(i) = 0
    End Sub

    ''' <summary>
    ''' Node with an air valve. Air comes in when the head falls below the node elevation, with
    ''' Hp = zn - ka.Qa^2. Type 5 lets it out again (Hp = zn + ka.Qa^2) and shuts when the pocket is
    ''' gone; type 6 keeps it (dvol is its volume at atmospheric pressure), compressed isothermally.
    ''' </summary>
    Function HVentosa(ByVal i As Integer, ByVal sc As Double, ByVal sb As Double) As Double
        Dim r, q, lo, hi, hp As Double
        Dim it As Integer
        If dka(i) = 0 Then Return sc / sb
        r = sb * zn(i) - sc
        If Not dretiene(i) Then
            If daire(i) <= 0 And r <= 0 Then Return sc / sb
            q = 2 * r / (1 + Math.Sqrt(1 + 4 * sb * dka(i) * Math.Abs(r)))
            ' The pocket cannot give out more air than it holds; then the valve shuts.
            If daire(i) + q * dt < 0 Then q = -daire(i) / dt
            daire(i) = daire(i) + q * dt
            hp = (sc + q) / sb
        Else
            If dvol(i) <= 0 And r <= 0 Then Return sc / sb
            ' Pocket volume from continuity less the volume of its air at the head hp: decreasing in hp.
            lo = zn(i) - hatm + 0.000001
            hi = Math.Max(sc / sb, zn(i)) + 1
            Do While VolVentosa(i, hi, sc, sb) > 0
                hi = hi + 2 * (hi - lo)
            Loop
            For it = 1 To 60
                hp = 0.5 * (lo + hi)
                If VolVentosa(i, hp, sc, sb) > 0 Then lo = hp Else hi = hp
            Next it
            hp = 0.5 * (lo + hi)
            q = 0
            If hp < zn(i) Then q = Math.Sqrt((zn(i) - hp) / dka(i))
            dvol(i) = dvol(i) + q * dt
            daire(i) = dvol(i) * hatm / (hp - zn(i) + hatm)
        End If
        If daire(i) > vmaxn(i) Then vmaxn(i) = daire(i)
        If Math.Abs(q) > qvmaxn(i) Then qvmaxn(i) = Math.Abs(q)
        Return hp
    End Function

    Private Function VolVentosa(ByVal i As Integer, ByVal hp As Double, ByVal sc As Double, ByVal sb As Double) As Double
        Dim q As Double = 0
        If hp < zn(i) Then q = Math.Sqrt((zn(i) - hp) / dka(i))
        Return (dvol(i) + q * dt) * hatm / (hp - zn(i) + hatm) - daire(i) - dt * (sb * hp - sc)
    End Function

    ''' <summary>
    ''' Relief valve: n valves opening at pressure p1 (m), fully open at p2 with flow qf each (m3/s).
    ''' </summary>
    Sub IniciarAliviadora(ByVal i As Integer, ByVal n As Single, ByVal p1 As Single, ByVal p2 As Single, ByVal qf As Single)
        dnum(i) = n
        dp1(i) = p1
        dp2(i) = p2
        dqf(i) = qf
    End Sub

    ''' <summary>
    ''' Flow out of the relief valves at node head hp: the lift grows linearly from p1 to p2 and
    ''' the valve discharges as an orifice, n.qf.lift.sqrt(p / p2).
    ''' </summary>
    Function QAliviadora(ByVal i As Integer, ByVal hp As Double) As Double
        Dim p, alza As Double
        p = hp - zn(i)
        If p <= dp1(i) Then Return 0
        alza = 1
        If p < dp2(i) Then alza = (p - dp1(i)) / (dp2(i) - dp1(i))
        Return dnum(i) * dqf(i) * alza * Math.Sqrt(p / dp2(i))
    End Function

    ''' <summary>
    ''' Node with relief valves (10) and, for 11 and 12, the outflow through the orifice (and the
    ''' shut-off valve of 12): the head where the pipe ends give what the node lets out.
    ''' </summary>
    Function HAliviadora(ByVal i As Integer, ByVal sc As Double, ByVal sb As Double) As Double
        Dim lo, hi, hp As Double
        Dim it As Integer
        lo = zn(i)
        hi = sc / sb
        If hi <= lo Then Return hi
        For it = 1 To 60
            hp = 0.5 * (lo + hi)
            If sc - sb * hp - QAliviadora(i, hp) - QSalidaAliviadora(i, hp) > 0 Then lo = hp Else hi = hp
        Next it
        Return 0.5 * (lo + hi)
    End Function

    ''' <summary>
    ''' Outflow at head hp through the orifice of types 11 and 12 (cd from the nominal pressure head
    ''' ee(j+5) and flow ee(j+6), as type 8), for 12 behind its shut-off valve (type ee(j+7),
    ''' diameter ee(j+8) mm) at the opening of its Form14 table (ee(j+9) rows from ee(j+12)).
    ''' </summary>
    Private Function QSalidaAliviadora(ByVal i As Integer, ByVal hp As Double) As Double
        Dim j As Integer = ijoe(i)
        Dim cd As Single
        If tnudo(i) = 10 Or hp <= zn(i) Then Return 0
        cd = ee(j + 6) / Math.Sqrt(ee(j + 5))
        If tnudo(i) = 12 And ee(j + 9) >= 1 Then
            cd = Valvula(ee(j + 7), ee(j + 8), Apertura(j + 9, j + 12), cd)
        End If
        Return cd * Math.Sqrt(hp - zn(i))
    End Function

End Class
