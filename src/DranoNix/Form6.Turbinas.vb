''' <summary>
''' Hydro plants (ВЕЦ), node types 25, 26 and 27, as boundary conditions of the solver. The plant
''' takes the flow of the node and lets it out to its tailwater level ee(j+11) through ee(j+1)
''' equal turbines and the local losses ee(j+9) at the flow ee(j+10). Each turbine follows the
''' general characteristics below: unit flow and unit torque against unit speed at its opening.
''' </summary>
Partial Class Form6

    ''' <summary>
    ''' General characteristics by metric specific speed nsTurb (rows, read between them): at the
    ''' opening of best efficiency ee(j+5), unit flow q11 = Q/√H and unit torque t11 = T/H against
    ''' the unit speed n11 = N/√H, at n11 = 0, 0.5 ... 2.5 times its optimum, all relative to the
    ''' best efficiency point. Slow runners take less water as they speed up and run away at about
    ''' 1.6 times the optimal unit speed, fast ones take more and run away at about 2.4 times. The
    ''' efficiency ee(j+4) · n11 · t11 / q11 is largest at the optimum. Both scale with the opening.
    ''' </summary>
    Private nsTurb() As Single = {110, 250, 450, 680}
    Private q11Turb(,) As Single = {{1.45, 1.25, 1, 0.72, 0.45, 0.25}, {1.2, 1.1, 1, 0.88, 0.74, 0.6}, _
                                    {0.9, 0.95, 1, 1.05, 1.08, 1.1}, {0.7, 0.85, 1, 1.15, 1.28, 1.38}}
    Private t11Turb(,) As Single = {{2.67, 1.83, 1, 0.17, -0.67, -1.5}, {2.25, 1.63, 1, 0.38, -0.25, -0.88}, _
                                    {2, 1.5, 1, 0.5, 0, -0.5}, {1.71, 1.36, 1, 0.64, 0.29, -0.07}}

    ''' <summary>
    ''' State of the turbines of node i: speed as a share of the rated speed ee(j+2) (what revoluc
    ''' holds), opening as a share of the opening of best efficiency, and the opening at t = 0.
    ''' </summary>
    Private alfaTurb(), aperTurb(), aper0Turb() As Single

    ''' <summary>
    ''' Boundary condition of a plant at node i (contract at CondicionNudo). At t = 0 the turbines
    ''' pass the flow of the initial state: 25 and 26 at the rated speed, 27 standing. The guide
    ''' vanes move straight, a full stroke between closed and the opening of best efficiency taking
    ''' ee(j+8) s: 25 and 26 close, 27 opens up to that opening. 25 stays on the grid at the rated
    ''' speed; 26 is off it, so the turbine's torque alone turns the masses GD2 ee(j+3) of each unit
    ''' (in 1000 kg·m2 after CU); 27 speeds up the same way until it reaches the rated speed, where
    ''' it is put on the grid and stays.
    ''' </summary>
    Private Sub NudoTurbina(ByVal i As Integer, ByRef hp As Single, ByRef qx As Single)
        Dim j As Integer = ijoe(i)
        Dim h1, q, kl As Double

        If ee(j + 10) > 0 Then kl = ee(j + 9) / ee(j + 10) ^ 2
        If inicio Then
            If alfaTurb Is Nothing Then ReDim alfaTurb(cnudo), aperTurb(cnudo), aper0Turb(cnudo)
            alfaTurb(i) = If(tnudo(i) = 27, 0, 1)
            q = qn(i)
            aper0Turb(i) = q / QTurbina(i, hn(i) - ee(j + 11) - kl * q * Math.Abs(q), alfaTurb(i), 1)
            aperTurb(i) = aper0Turb(i)
            revn(i) = alfaTurb(i)
            hp = hn(i)
            qx = q
            Igualar(hp)
            Exit Sub
        End If
        If tnudo(i) = 27 Then
            aperTurb(i) = Math.Min(aper0Turb(i) + t / ee(j + 8), Math.Max(aper0Turb(i), 1))
        Else
            aperTurb(i) = Math.Max(aper0Turb(i) - t / ee(j + 8), 0)
        End If
        ResolverTurbina(i, sc, sb, h1, q)
        hp = h1
        qx = q
        Igualar(hp)
        If tnudo(i) = 26 Or alfaTurb(i) < 1 Then
            alfaTurb(i) += dt * TTurbina(i, h1 - ee(j + 11) - kl * q * Math.Abs(q), alfaTurb(i), aperTurb(i)) _
                / (ee(j + 3) * 1000 / 4 * ee(j + 2) * Math.PI / 30)
            If tnudo(i) = 27 Then alfaTurb(i) = Math.Min(alfaTurb(i), 1)
        End If
        revn(i) = alfaTurb(i)
    End Sub

    ''' <summary>
    ''' Reads table tabla at specific speed ns and unit speed x (share of the optimal one),
    ''' straight between the points, held at the ends.
    ''' </summary>
    Private Function CaracTurbina(ByVal tabla(,) As Single, ByVal ns As Single, ByVal x As Double) As Double
        Dim a, b As Double
        Dim k, m As Integer

        x = Math.Min(Math.Max(2 * x, 0), 4.999)
        m = Fix(x)
        ns = Math.Min(Math.Max(ns, nsTurb(0)), nsTurb(3))
        k = 0
        Do While k < 2 And ns > nsTurb(k + 1)
            k += 1
        Loop
        b = (ns - nsTurb(k)) / (nsTurb(k + 1) - nsTurb(k))
        a = tabla(k, m) + (x - m) * (tabla(k, m + 1) - tabla(k, m))
        Return a + b * (tabla(k + 1, m) + (x - m) * (tabla(k + 1, m + 1) - tabla(k + 1, m)) - a)
    End Function

    ''' <summary>
    ''' Unit speed of node i's turbines (share of the optimal one) at the net head hn (m) and speed
    ''' ratio alfa: N/No · √(HR/H), with the rated head HR = ee(j+13).
    ''' </summary>
    Private Function N11Turbina(ByVal i As Integer, ByVal hn As Double, ByVal alfa As Double) As Double
        Dim j As Integer = ijoe(i)
        Return alfa * ee(j + 2) / ee(j + 6) * Math.Sqrt(ee(j + 13) / Math.Max(Math.Abs(hn), 0.000001))
    End Function

    ''' <summary>
    ''' Flow of all of node i's turbines (m3/s) at the net head hn and opening aper: each passes
    ''' the rated flow ee(j+14) at the rated head and speed and aper = 1, and Q/√H follows q11.
    ''' Under a negative net head the water goes back the same way.
    ''' </summary>
    Private Function QTurbina(ByVal i As Integer, ByVal hn As Double, ByVal alfa As Double, ByVal aper As Double) As Double
        Dim j As Integer = ijoe(i)
        Return ee(j + 1) * ee(j + 14) * aper * Math.Sign(hn) * Math.Sqrt(Math.Abs(hn) / ee(j + 13)) _
            * CaracTurbina(q11Turb, ee(j + 21), N11Turbina(i, hn, alfa)) / CaracTurbina(q11Turb, ee(j + 21), ee(j + 2) / ee(j + 6))
    End Function

    ''' <summary>
    ''' Torque of one turbine (N·m): T/H follows t11, scaled so that at the optimum the power is
    ''' ρ·g·Q·H times the best efficiency ee(j+4).
    ''' </summary>
    Private Function TTurbina(ByVal i As Integer, ByVal hn As Double, ByVal alfa As Double, ByVal aper As Double) As Double
        Dim j As Integer = ijoe(i)
        Return 9810 * ee(j + 4) * ee(j + 14) * hn * aper / (ee(j + 6) * Math.PI / 30) _
            * CaracTurbina(t11Turb, ee(j + 21), N11Turbina(i, hn, alfa)) / CaracTurbina(q11Turb, ee(j + 21), ee(j + 2) / ee(j + 6))
    End Function

    ''' <summary>
    ''' Flow q of node i's plant when the pipes give q = cq - bq·hp at the node head hp: q and hp
    ''' by halving, since q - QTurbina grows with q, between q = 0 and the flow at which hp is the
    ''' tailwater level.
    ''' </summary>
    Private Sub ResolverTurbina(ByVal i As Integer, ByVal cq As Double, ByVal bq As Double, ByRef hp As Double, ByRef q As Double)
        Dim j As Integer = ijoe(i)
        Dim q1, q2, kl As Double
        Dim n As Integer

        If ee(j + 10) > 0 Then kl = ee(j + 9) / ee(j + 10) ^ 2
        q1 = 0
        q2 = cq - bq * ee(j + 11)
        For n = 1 To 50
            q = (q1 + q2) / 2
            hp = (cq - q) / bq
            If (q - QTurbina(i, hp - ee(j + 11) - kl * q * Math.Abs(q), alfaTurb(i), aperTurb(i))) * Math.Sign(q2) > 0 Then
                q2 = q
            Else
                q1 = q
            End If
        Next n
    End Sub

End Class
