''' <summary>
''' Pump nodes (types 13 to 24, 32 and 48) as boundary conditions of the simulation. A pump lifts
''' the flow Q (m3/s, all its pumps together) from its suction side to its node: from the sump
''' level ee(j + 37), or for the internal types 32 and 48 from the end of the pipe that arrives at
''' the node. Heads across it: suction + pump head - local losses ee(j + 35) * (Q / ee(j + 36))^2
''' - valve loss = node head.
''' A running pump (13, 17, 19, 23) keeps its speed and follows the curve fitted as checkbom fits
''' it, per pump at Q / ee(j + 1). The others trip at t = 0 and run down by their inertia, GD2 / 4,
''' with four-quadrant (Suter) curves: x = π + atan2(v, α), WH = h / (α² + v²), WB = β / (α² + v²),
''' where α, v, h, β are speed, flow, head and torque over the rated ones. The rated point is the
''' initial one (the pump's share of the initial flow, its head on the curve, the efficiency fitted
''' there), so that t = 0 matches calpre1; WH = WB = 0.5 there, at x = 5π/4.
''' </summary>
Partial Public Class Form6

    ''' <summary>
    ''' Built-in general four-quadrant curves, used when Form14 has put none into CurvasWHT(0):
    ''' rows of x (degrees), WH, WB. Made for a radial pump from h = 1.25α² + 0.35αv - 0.6v² and
    ''' β = 0.55α² + 0.85αv - 0.4v² in normal pumping, with the other three quadrants joined to it
    ''' (shut-off head 1.25 and torque 0.55, runaway speed about 1.1 at rated head).
    ''' </summary>
    Private Shared ReadOnly SuterGeneral(,) As Double = {
        {0, 0.4, -0.45}, {15, 0.463, -0.291}, {30, 0.537, -0.061}, {45, 0.6, 0.179}, {60, 0.637, 0.364},
        {75, 0.637, 0.445}, {90, 0.6, 0.4}, {105, 0.556, 0.46}, {120, 0.611, 0.524}, {135, 0.75, 0.575},
        {150, 0.936, 0.599}, {165, 1.119, 0.59}, {180, 1.25, 0.55}, {195, 1.214, 0.699}, {210, 0.939, 0.681},
        {225, 0.5, 0.5}, {240, 0.014, 0.206}, {255, -0.389, -0.124}, {270, -0.6, -0.4}, {285, -0.583, -0.478},
        {300, -0.437, -0.542}, {315, -0.2, -0.575}, {330, 0.063, -0.567}, {345, 0.283, -0.522}, {360, 0.4, -0.45}}

    ''' <summary>
    ''' Per node: the speed ratio alfaB and flow qB (m3/s) of the last step, the rated flow of one
    ''' pump qRB and its head hRB, the run-down factor kB = ρ g qR HR / (ηR ωR² I) (so dα/dt = -kB β),
    ''' the curve P1 + P2 q + P3 q² of one pump and the local loss coefficient kpB. suterB: the Suter
    ''' rows in use, x in radians from row 1 as Form14 keeps them in CurvasWHT(0).
    ''' </summary>
    Private alfaB(), qB(), qRB(), hRB(), kB(), kpB(), p1B(), p2B(), p3B() As Double
    Private suterB(,) As Double

    ''' <summary>
    ''' Boundary condition of a pump node (see the contract at CondicionNudo). The suction head is
    ''' cs - bs Q and the discharge head cd + bd Q: a sump (bs = 0) and every pipe end of the node,
    ''' or for 32 and 48 the pipes that arrive and the pipes that leave. A tripping pump takes its
    ''' new speed from the mean of the torques at the start and at the end of the step.
    ''' With a device (17 to 24) the node is solved by the device's routine of Form6.Dispositivos
    ''' (the same as for types 1 to 4 and 10), the pumps taken as one more pipe end: their flow
    ''' straightened about the node head of the last step.
    ''' </summary>
    Private Sub NudoBomba(ByVal i As Integer, ByRef hp As Single, ByRef qx As Single)
        Dim e As Integer
        Dim cs, bs, cd, bd, a0, b0, Q, h1, s1 As Double
        Dim interna As Boolean = (tnudo(i) = 32 Or tnudo(i) = 48)
        Dim corre As Boolean = (tnudo(i) = 13 Or tnudo(i) = 17 Or tnudo(i) = 19 Or tnudo(i) = 23)
        Dim equipo As Boolean = (tnudo(i) >= 17 And tnudo(i) <= 24)

        If inicio Then
            ' NudoDispositivo sizes the device arrays then.
            If equipo Then NudoDispositivo(i, hp, qx)
            IniciarBomba(i)
            hp = hn(i)
            Igualar(hp)
            Exit Sub
        End If
        If interna Then
            Lado(-1, cs, bs)
            Lado(1, cd, bd)
        Else
            cs = ee(ijoe(i) + 37)
            Lado(0, cd, bd)
        End If
        a0 = alfaB(i)
        If Not corre Then
            b0 = Bomba(i, qB(i), 2)
            alfaB(i) = a0 - dt * kB(i) * b0
        End If
        If equipo Then
            h1 = hnodo(i)
            Q = CaudalBomba(i, cs, 0, h1, 0)
            s1 = (CaudalBomba(i, cs, 0, h1 + 0.05, 0) - CaudalBomba(i, cs, 0, h1 - 0.05, 0)) / 0.1
            Select Case tnudo(i)
                Case 17 To 20
                    hp = HCamara(i, sc + Q - s1 * h1, sb - s1)
                Case 21, 22
                    hp = HTanque(i, sc + Q - s1 * h1, sb - s1)
                Case Else
                    hp = HAliviadora(i, sc + Q - s1 * h1, sb - s1)
            End Select
            Q = Q + s1 * (hp - h1)
        Else
            Q = CaudalBomba(i, cs, bs, cd, bd)
            hp = cd + bd * Q
        End If
        If Not corre Then
            alfaB(i) = a0 - dt * kB(i) * (b0 + Bomba(i, Q, 2)) / 2
            If Not equipo Then
                Q = CaudalBomba(i, cs, bs, cd, bd)
                hp = cd + bd * Q
            End If
        End If
        qB(i) = Q
        revn(i) = alfaB(i)
        For e = 1 To ne
            If interna And es(e) = -1 Then eh(e) = cs - bs * Q Else eh(e) = hp
        Next
        If interna Then qx = 0 Else qx = sc - sb * hp
    End Sub

    ''' <summary>
    ''' The pipe ends of the node with es = s (0: all of them) at one head hl: the flow they bring
    ''' is (c - hl) / b, so hl = c + b Q when Q leaves through them, c - b Q when Q arrives.
    ''' </summary>
    Private Sub Lado(ByVal s As Integer, ByRef c As Double, ByRef b As Double)
        Dim e As Integer
        Dim sc1, sb1 As Double
        For e = 1 To ne
            If s = 0 Or es(e) = s Then
                sc1 = sc1 + ec(e) / eb(e)
                sb1 = sb1 + 1 / eb(e)
            End If
        Next
        c = sc1 / sb1
        b = 1 / sb1
    End Sub

    ''' <summary>
    ''' Sets node i's pump up from ee (in SI after cu) at the initial flow: -qn (calpre1) from a
    ''' sump, for 32 and 48 the flow of the pipes that leave the node.
    ''' </summary>
    Private Sub IniciarBomba(ByVal i As Integer)
        Dim j, k, n As Integer
        Dim zq(10), zh(10), ze(10), P1, P2, P3, E1, E2, E3 As Single
        Dim wR As Double

        If alfaB Is Nothing Then
            ReDim alfaB(cnudo), qB(cnudo), qRB(cnudo), hRB(cnudo), kB(cnudo), kpB(cnudo), p1B(cnudo), p2B(cnudo), p3B(cnudo)
            If CurvasWHT.Count > 0 AndAlso CurvasWHT(0) IsNot Nothing Then
                suterB = CurvasWHT(0)
            Else
                ReDim suterB(SuterGeneral.GetUpperBound(0) + 1, 2)
                For k = 0 To SuterGeneral.GetUpperBound(0)
                    suterB(k + 1, 0) = SuterGeneral(k, 0) * Math.PI / 180
                    suterB(k + 1, 1) = SuterGeneral(k, 1)
                    suterB(k + 1, 2) = SuterGeneral(k, 2)
                Next k
            End If
        End If
        j = ijoe(i)
        n = CInt(ee(j + 4))
        For k = 1 To n
            zq(k) = ee(j + 4 + k)
            zh(k) = ee(j + 14 + k)
            ze(k) = ee(j + 24 + k)
        Next k
        parabola(zq, zh, P1, P2, P3, n)
        parabola(zq, ze, E1, E2, E3, n)
        p1B(i) = P1
        p2B(i) = P2
        p3B(i) = P3
        alfaB(i) = 1
        revn(i) = 1
        If tnudo(i) = 32 Or tnudo(i) = 48 Then
            For k = fi(i) To fi(i + 1) - 1
                If fs(k) = 1 Then qB(i) = qB(i) + qo(fk(k))
            Next k
        Else
            qB(i) = -qn(i)
        End If
        qRB(i) = qB(i) / ee(j + 1)
        hRB(i) = P1 + P2 * qRB(i) + P3 * qRB(i) ^ 2
        If ee(j + 36) > 0 Then kpB(i) = ee(j + 35) / ee(j + 36) ^ 2
        ' The device of 17 to 24 from its slots (Form9's nfe), in SI: cu leaves the diameter at 38
        ' in m (for 23 and 24, where 38 is the count, divided by 1000), the rest as entered.
        Select Case tnudo(i)
            Case 17, 18
                IniciarCamara(i, ee(j + 68), ee(j + 38), ee(j + 39) / 1000, ee(j + 71), ee(j + 40), ee(j + 41), ee(j + 44), ee(j + 42), ee(j + 43), ee(j + 45), hn(i))
            Case 19, 20
                IniciarCamara(i, 1, ee(j + 38), ee(j + 39) / 1000, ee(j + 71), ee(j + 41), 0, hn(i), ee(j + 42), ee(j + 43), 0, hn(i))
            Case 21
                IniciarTanque(i, ee(j + 38), ee(j + 39) / 1000, ee(j + 40), ee(j + 41), 0, 0, 0)
            Case 22
                IniciarTanque(i, ee(j + 38), ee(j + 39) / 1000, ee(j + 40), ee(j + 40) + ee(j + 38), ee(j + 41), ee(j + 42), ee(j + 43) / 1000)
            Case 23, 24
                IniciarAliviadora(i, 1000 * ee(j + 38), ee(j + 39), ee(j + 40), ee(j + 41) / 1000)
        End Select
        ' I = GD2 / 4; cu leaves GD2 divided by 1000.
        wR = Math.PI * ee(j + 2) / 30
        kB(i) = g * 1000 * qRB(i) * hRB(i) / ((E1 + E2 * qRB(i) + E3 * qRB(i) ^ 2) * wR ^ 2 * 250 * ee(j + 3))
    End Sub

    ''' <summary>
    ''' Flow of the pumps of node i, the root of Exceso by bisection within 20 times the rated flow.
    ''' A check valve (14, 15, 18, 20 to 22, 24, 32) holds it at zero when the pumps cannot push
    ''' forward; with the bypass of 15 it flows back through the bypass instead. A closed valve of 16
    ''' or 48 holds it at zero.
    ''' </summary>
    Private Function CaudalBomba(ByVal i As Integer, ByVal cs As Double, ByVal bs As Double, ByVal cd As Double, ByVal bd As Double) As Double
        Dim lo, hi, m As Double
        Dim n As Integer

        hi = 20 * ee(ijoe(i) + 1) * Math.Abs(qRB(i))
        lo = -hi
        Select Case tnudo(i)
            Case 14, 15, 18, 20, 21, 22, 24, 32
                If Exceso(i, 0, cs, bs, cd, bd) > 0 Then
                    lo = 0
                ElseIf tnudo(i) = 15 Then
                    hi = 0
                Else
                    Return 0
                End If
            Case 16, 48
                If Apertura(ijoe(i) + 40, ijoe(i) + 56) <= 0 Then Return 0
        End Select
        For n = 1 To 60
            m = (lo + hi) / 2
            If Exceso(i, m, cs, bs, cd, bd) > 0 Then lo = m Else hi = m
        Next n
        Return (lo + hi) / 2
    End Function

    ''' <summary>
    ''' Head the pumps give at flow Q beyond what the discharge side takes: suction + pump head -
    ''' local losses - valve or bypass loss - discharge head. It falls as Q grows.
    ''' </summary>
    Private Function Exceso(ByVal i As Integer, ByVal Q As Double, ByVal cs As Double, ByVal bs As Double, ByVal cd As Double, ByVal bd As Double) As Double
        Dim j As Integer = ijoe(i)
        Dim perdida As Double = kpB(i) * Q * Math.Abs(Q)

        Select Case tnudo(i)
            Case 15
                ' Back through the bypass: one velocity head of its flow.
                If Q < 0 Then perdida = perdida + Q * Math.Abs(Q) / (2 * g * (Math.PI * ee(j + 38) ^ 2 / 4) ^ 2)
            Case 16, 48
                ' What the valve (type ee(j + 39), 1 for the first of tvalvula) loses beyond its loss
                ' when fully open, which the local losses hold: Valvula with no orifice after it.
                perdida = perdida + Q * Math.Abs(Q) / Valvula(ee(j + 39), 1000 * ee(j + 38), Apertura(j + 40, j + 56), Single.PositiveInfinity) ^ 2
        End Select
        Return cs - bs * Q + Bomba(i, Q) - perdida - cd - bd * Q
    End Function

    ''' <summary>
    ''' Value of column col (1 WH, 2 WB) of the Suter rows at x, by straight lines between rows; x is
    ''' taken into 0..2π first.
    ''' </summary>
    Private Function Suter(ByVal x As Double, ByVal col As Integer) As Double
        Dim k As Integer = 1
        Dim n As Integer = suterB.GetUpperBound(0)

        x = x - 2 * Math.PI * Math.Floor(x / (2 * Math.PI))
        Do While k < n - 1 And x > suterB(k + 1, 0)
            k = k + 1
        Loop
        Return suterB(k, col) + (suterB(k + 1, col) - suterB(k, col)) * (x - suterB(k, 0)) / (suterB(k + 1, 0) - suterB(k, 0))
    End Function

    ''' <summary>
    ''' Head of the pumps of node i at flow Q (all pumps) and the speed alfaB(i): a running pump on
    ''' its fitted curve, a tripping one by WH. col = 2 gives a tripping pump's torque over the
    ''' rated one (by WB) instead.
    ''' </summary>
    Private Function Bomba(ByVal i As Integer, ByVal Q As Double, Optional ByVal col As Integer = 1) As Double
        Dim v As Double = Q / ee(ijoe(i) + 1)

        Select Case tnudo(i)
            Case 13, 17, 19, 23
                Return p1B(i) + p2B(i) * v + p3B(i) * v ^ 2
            Case Else
                v = v / qRB(i)
                Return (alfaB(i) ^ 2 + v ^ 2) * Suter(Math.PI + Math.Atan2(v, alfaB(i)), col) * If(col = 1, hRB(i), 1)
        End Select
    End Function

End Class
