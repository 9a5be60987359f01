''' <summary>
''' Моделиране. Form1.MenuItem14 shows it with ShowDialog between CU/calpre1/DErrorCH and rcu, so
''' everything here is in SI units. When shown it runs the transient by the method of
''' characteristics from the initial state to tfinal, drawn live in one Form7 (caso 3 or 4), and
''' then closes itself. Results: h, hmax, hmin, vmax, qvmax per point; vmaxn, qvmaxn per node;
''' grafico, qnt, revoluc rows 0..itg every iinter seconds for the nimpi nodes; t; terminar.
''' </summary>
Public Class Form6

    Const g As Single = 9.81
    ''' <summary>
    ''' Per pipe: B = a/(g A), the friction R of one reach (head loss R Q |Q|^(m-1)) and m.
    ''' </summary>
    Dim bt(), rt(), mt() As Single
    ''' <summary>
    ''' Per point: flow at the upstream and at the downstream face (they differ only while a vapour
    ''' cavity is open there), the cavity volume (m3), and the new time level of h, q1, q2.
    ''' </summary>
    Dim q1(), q2(), vc(), nh(), nq1(), nq2() As Single
    ''' <summary>
    ''' Per node: head, flow leaving the network there (m3/s, as qn) and relative speed of a machine
    ''' (0 where there is none), cavity volume (m3).
    ''' </summary>
    Dim hnodo(), qnodo(), revn(), vcn() As Single
    ''' <summary>
    ''' Pipe ends at the nodes: those of node i are fi(i) to fi(i + 1) - 1 of fk (pipe) and fs (+1
    ''' the pipe leaves the node, -1 it arrives).
    ''' </summary>
    Dim fi(), fk(), fs() As Integer
    ''' <summary>
    ''' The ends of the node being solved, sc and sb, and inicio; see the contract at CondicionNudo.
    ''' </summary>
    Dim ne As Integer
    Dim ek(), ep(), es() As Integer
    Dim ec(), eb(), eh() As Single
    Dim sc, sb As Single
    Dim inicio As Boolean
    ''' <summary>
    ''' The live Form7 of the run.
    ''' </summary>
    Dim vivo As Form7
    ''' <summary>
    ''' Loss coefficient K = head loss / (V²/2g) of each valve type (rows in tvalvula order) at 0,
    ''' 10, ..., 100 % opening. Column 0 is not read: a closed valve passes nothing.
    ''' </summary>
    Shared kvalv(,) As Single = { _
        {0, 250, 45, 17, 7.5, 3.6, 1.8, 0.9, 0.45, 0.22, 0.12}, _
        {0, 2500, 700, 180, 55, 20, 8, 3.3, 1.4, 0.6, 0.3}, _
        {0, 400, 100, 45, 25, 16, 11, 8.5, 7, 6.2, 5.8}, _
        {0, 8000, 1500, 300, 90, 31, 12, 4.2, 1.3, 0.25, 0.05}, _
        {0, 9000, 1800, 350, 110, 40, 15, 5, 1.5, 0.3, 0.05}, _
        {0, 6000, 1000, 220, 70, 27, 11, 4.5, 1.6, 0.4, 0.1}, _
        {0, 40, 10, 4.4, 2.5, 1.6, 1.1, 0.82, 0.63, 0.49, 0.4}}

    Private Sub Form6_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If Preparar() Then Simular()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closing the window while the run goes on ends it there; the results so far stay.
    ''' </summary>
    Private Sub Form6_FormClosing(ByVal sender As System.Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        terminar = True
    End Sub

    ''' <summary>
    ''' Discretisation, profile, initial state and pipe constants. False when a node type is not
    ''' modelled yet (the run is refused with a message).
    ''' </summary>
    Private Function Preparar() As Boolean
        Dim k, i, p, n, m, np, cman, col As Integer
        Dim lamaxt, dx, x, x0, z0, x1, z1, d, ar, f, re As Single

        ' The results of an earlier run are cleared below: Резултати stays locked until this run.
        t = 0
        Form5.Predeterminar()
        ' Discretisation as Form2 does it, when the user has not opened Form2.
        If dt <= 0 Then
            Detcstrmax(cstrmax, lamaxt, cman)
            dt = lamaxt / cstra
            For k = 1 To ctramo
                col = indice(k)
                If longi(k) = 0 Then
                    puntos(k) = 1
                    acor(k) = a(col)
                Else
                    puntos(k) = Fix(longi(k) / (dt * a(col)) + 1.5)
                    If puntos(k) = 1 Then puntos(k) = 2
                    acor(k) = longi(k) / (dt * (puntos(k) - 1))
                End If
            Next
        End If

        ReDim ijo(ctramo + 1), limx(ctramo + 1), bt(ctramo), rt(ctramo), mt(ctramo)
        ijo(1) = 0
        For k = 1 To ctramo
            ijo(k + 1) = ijo(k) + puntos(k)
            limx(k) = puntos(k)
        Next
        ' GraficarLP draws the route's first point, then points 2..puntos of each pipe of the route.
        limx(ctramo + 1) = 1
        For Each k In lista
            limx(ctramo + 1) = limx(ctramo + 1) + puntos(Math.Abs(k)) - 1
        Next
        np = ijo(ctramo + 1)
        ReDim h(np), z(np), hmax(np), hmin(np), vmax(np), qvmax(np)
        ReDim q1(np), q2(np), vc(np), nh(np), nq1(np), nq2(np)
        ReDim hnodo(cnudo), qnodo(cnudo), revn(cnudo), vcn(cnudo), vmaxn(cnudo), qvmaxn(cnudo)
        ReDim fi(cnudo + 1), fk(2 * ctramo), fs(2 * ctramo)

        For k = 1 To ctramo
            n = puntos(k)
            dx = longi(k) / (n - 1)
            For p = 1 To n
                i = ijo(k) + p
                ' Profile: node nudos(k,1) at 0, the internal points (mza = distance from it, za =
                ' elevation) in order, node nudos(k,2) at longi.
                x = (p - 1) * dx
                x0 = 0
                z0 = zn(nudos(k, 1))
                For m = 1 To zca(k) + 1
                    If m <= zca(k) Then
                        x1 = mza(k, m)
                        z1 = za(k, m)
                    Else
                        x1 = longi(k)
                        z1 = zn(nudos(k, 2))
                    End If
                    If x <= x1 Or m = zca(k) + 1 Then
                        If x1 > x0 Then z(i) = z0 + (z1 - z0) * (x - x0) / (x1 - x0) Else z(i) = z1
                        Exit For
                    End If
                    x0 = x1
                    z0 = z1
                Next
                ' Initial state: the head line between the node heads, the pipe's flow.
                h(i) = hn(nudos(k, 1)) + (hn(nudos(k, 2)) - hn(nudos(k, 1))) * (p - 1) / (n - 1)
                q1(i) = qo(k)
                q2(i) = qo(k)
            Next
            d = dia(indice(k))
            ar = Math.PI * d * d / 4
            bt(k) = acor(k) / (g * ar)
            Select Case formula
                Case "H"
                    ' Q = K dH^0.54 with calpre1's K for the length dx.
                    mt(k) = 1 / 0.54
                    rt(k) = dx / (0.0000035834 * cc(indice(k)) * (d * 1000) ^ 2.63 / 1000) ^ mt(k)
                Case "M"
                    mt(k) = 2
                    rt(k) = cc(indice(k)) ^ 2 * dx / (ar * ar * (d / 4) ^ (4 / 3))
                Case Else
                    ' Darcy-Weisbach, roughness in mm, f by Swamee-Jain at the initial flow.
                    mt(k) = 2
                    re = Math.Abs(qo(k)) / ar * d / 0.000001
                    If re > 0 Then x = 5.74 / re ^ 0.9 Else x = 0
                    f = 0.25 / Math.Log10(cc(indice(k)) / 1000 / (3.7 * d) + x) ^ 2
                    rt(k) = f * dx / (2 * g * d * ar * ar)
            End Select
        Next

        ' Pipe ends by node.
        m = 0
        For i = 1 To cnudo
            fi(i) = m
            For k = 1 To ctramo
                If nudos(k, 1) = i Then
                    fk(m) = k
                    fs(m) = 1
                    m = m + 1
                End If
                If nudos(k, 2) = i Then
                    fk(m) = k
                    fs(m) = -1
                    m = m + 1
                End If
            Next
            hnodo(i) = hn(i)
            qnodo(i) = qn(i)
        Next
        fi(cnudo + 1) = m
        ReDim ek(m), ep(m), es(m), ec(m), eb(m), eh(m)

        ' One call per node before the first step: refuses types not modelled, sets up state.
        inicio = True
        For i = 1 To cnudo
            Extremos(i)
            If Not CondicionNudo(i, x, f) Then
                ShowMsg("Възел " & Trim(nudo(i)) & ": тип " & tnudo(i) & " (" & Trim(descn(tnudo(i))) & ") още не се моделира." & vbCrLf & _
                        "Моделирането не е възможно.", ShowMsgImage.Critical, "Моделиране")
                Return False
            End If
        Next
        inicio = False

        For i = 1 To np
            hmax(i) = h(i)
            hmin(i) = h(i)
        Next
        itg = 0
        terminar = False
        Guardar(0)
        Return True
    End Function

    ''' <summary>
    ''' Steps by dt to tfinal, storing a row every iinter seconds (at most 1000 rows, never more
    ''' than 32766) and redrawing the live Form7 at each. Rapidez below 100 % waits longer per row;
    ''' detenido pauses.
    ''' </summary>
    Private Sub Simular()
        Dim nt, nint, paso As Integer
        Dim espera As Date

        nt = CInt(Math.Ceiling(tfinal / dt - 0.001))
        nint = Math.Max(1, CInt(Math.Ceiling(nt / 1000)))
        iinter = nint * dt

        caso = vista
        F3activo = (vista = 3)
        F4activo = (vista = 4)
        vivo = New Form7
        vivo.Show()

        For paso = 1 To nt
            t = paso * dt
            Paso1()
            If paso Mod nint = 0 And itg < 32766 Then
                itg = itg + 1
                Guardar(itg)
                Label1.Text = "t = " & Format(t, "0.00") & " с от " & Format(tfinal, "0.00") & " с"
                ProgressBar1.Value = CInt(100 * paso / nt)
                Dibujar()
                espera = Now.AddMilliseconds(10 * (100 - Rapidez))
                Do While Now < espera
                    Application.DoEvents()
                    Threading.Thread.Sleep(1)
                Loop
            End If
            Application.DoEvents()
            Do While detenido And Not terminar
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop
            If terminar Then Exit For
        Next
        terminar = True

        ' The live window stays with the envelopes, paused, so its table and copy buttons work.
        If Not vivo.IsDisposed Then
            detenido = True
            vivo.Button1.Text = "Продължаване"
            vivo.Button1.Enabled = False
            vivo.Button3.Enabled = True
            vivo.Button4.Enabled = True
            vivo.ListBox1.Enabled = True
            vivo.TrackBar1.Enabled = False
            Dibujar()
        End If
    End Sub

    Private Sub Dibujar()
        If vivo.IsDisposed Then Exit Sub
        If F3activo Then vivo.GraficarLP(tramoF3)
        If F4activo Then vivo.GraficarHt()
    End Sub

    ''' <summary>
    ''' Row s of grafico, qnt and revoluc: column c is node nimpi(c).
    ''' </summary>
    Private Sub Guardar(ByVal s As Integer)
        Dim c As Integer
        For c = 1 To 14
            If nimpi(c) <> 0 Then
                grafico(s, c) = hnodo(nimpi(c))
                qnt(s, c) = qnodo(nimpi(c))
                revoluc(s, c) = revn(nimpi(c))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Friction term of pipe k for flow q.
    ''' </summary>
    Private Function Fr(ByVal k As Integer, ByVal q As Single) As Single
        Return rt(k) * q * Math.Abs(q) ^ (mt(k) - 1)
    End Function

    ''' <summary>
    ''' One time step, from the values at t - dt to those at t: interior points, then each node by
    ''' its boundary condition; a vapour cavity (discrete cavity model) at any point or node where
    ''' the head falls to the elevation plus vacio, closing when its volume returns to zero.
    ''' </summary>
    Private Sub Paso1()
        Dim k, i, p, e As Integer
        Dim cp, cm, hp, qu, qd1, hv, vnew, qx As Single
        Dim aux() As Single

        For k = 1 To ctramo
            For p = 2 To puntos(k) - 1
                i = ijo(k) + p
                cp = h(i - 1) + bt(k) * q2(i - 1) - Fr(k, q2(i - 1))
                cm = h(i + 1) - bt(k) * q1(i + 1) + Fr(k, q1(i + 1))
                hp = (cp + cm) / 2
                hv = z(i) + vacio
                If hp < hv Or vc(i) > 0 Then
                    qu = (cp - hv) / bt(k)
                    qd1 = (hv - cm) / bt(k)
                    vnew = vc(i) + (qd1 - qu) * dt
                    If vnew > 0 Then
                        vc(i) = vnew
                        nh(i) = hv
                        nq1(i) = qu
                        nq2(i) = qd1
                        If vnew > vmax(i) Then vmax(i) = vnew
                        ' qvmax is kept in l/s: Form8 and the report print it as it is.
                        If 1000 * Math.Abs(qd1 - qu) > qvmax(i) Then qvmax(i) = 1000 * Math.Abs(qd1 - qu)
                        Continue For
                    End If
                    vc(i) = 0
                End If
                nh(i) = hp
                nq1(i) = (cp - cm) / (2 * bt(k))
                nq2(i) = nq1(i)
            Next
        Next

        For i = 1 To cnudo
            Extremos(i)
            CondicionNudo(i, hp, qx)
            hv = zn(i) + vacio
            If hp < hv Or vcn(i) > 0 Then
                ' The pipes bring sc - hv sb at the vapour head; the rest fills the cavity.
                vnew = vcn(i) + (qx - (sc - hv * sb)) * dt
                If vnew > 0 Then
                    If vnew > vmaxn(i) Then vmaxn(i) = vnew
                    If Math.Abs(qx - (sc - hv * sb)) > qvmaxn(i) Then qvmaxn(i) = Math.Abs(qx - (sc - hv * sb))
                    hp = hv
                    Igualar(hp)
                Else
                    vnew = 0
                End If
                vcn(i) = vnew
            End If
            hnodo(i) = hp
            qnodo(i) = qx
            For e = 1 To ne
                nh(ep(e)) = eh(e)
                nq1(ep(e)) = -es(e) * (ec(e) - eh(e)) / eb(e)
                nq2(ep(e)) = nq1(ep(e))
                vmax(ep(e)) = vmaxn(i)
                qvmax(ep(e)) = 1000 * qvmaxn(i)
            Next
        Next

        aux = h
        h = nh
        nh = aux
        aux = q1
        q1 = nq1
        nq1 = aux
        aux = q2
        q2 = nq2
        nq2 = aux
        For i = 1 To ijo(ctramo + 1)
            If h(i) > hmax(i) Then hmax(i) = h(i)
            If h(i) < hmin(i) Then hmin(i) = h(i)
        Next
    End Sub

    ''' <summary>
    ''' Fills ne, ek, ep, es, ec, eb, sc and sb for node i from the values at the previous time.
    ''' </summary>
    Private Sub Extremos(ByVal i As Integer)
        Dim e, k, j As Integer
        ne = fi(i + 1) - fi(i)
        sc = 0
        sb = 0
        For e = 1 To ne
            k = fk(fi(i) + e - 1)
            ek(e) = k
            es(e) = fs(fi(i) + e - 1)
            If es(e) = 1 Then
                ' The pipe leaves the node: its first point, reached by the C- from point 2.
                ep(e) = ijo(k) + 1
                j = ep(e) + 1
                ec(e) = h(j) - bt(k) * q1(j) + Fr(k, q1(j))
            Else
                ' The pipe arrives: its last point, reached by the C+ from the point before.
                ep(e) = ijo(k) + puntos(k)
                j = ep(e) - 1
                ec(e) = h(j) + bt(k) * q2(j) - Fr(k, q2(j))
            End If
            eb(e) = bt(k)
            sc = sc + ec(e) / eb(e)
            sb = sb + 1 / eb(e)
        Next
    End Sub

    ''' <summary>
    ''' Every end of the node at head hp.
    ''' </summary>
    Private Sub Igualar(ByVal hp As Single)
        Dim e As Integer
        For e = 1 To ne
            eh(e) = hp
        Next
    End Sub

    ' BOUNDARY CONDITIONS OF THE NODES. Contract of the Sub of each type group, for node i at the
    ' new time t (the caller has run Extremos(i)):
    '   ends e = 1..ne of the node's pipes: ek(e) pipe, ep(e) its end point (index of h), es(e) +1
    '   when the pipe leaves the node (its C- characteristic reaches it), -1 when it arrives (C+);
    '   ec(e), eb(e): that characteristic, the flow INTO the node from end e is
    '   (ec(e) - eh(e)) / eb(e); sc = sum of ec/eb, sb = sum of 1/eb, so at one head hp the pipes
    '   bring sc - hp * sb.
    ' The Sub sets eh(e) of every end (Igualar(hp) for one head), hp (the node's head, graphed and
    ' checked for a cavity), qx (flow leaving the network at the node, m3/s, stored in qnt) and
    ' revn(i) when the node has a machine (relative speed, stored in revoluc). It may keep its own
    ' state between steps in arrays by node, set up while inicio is True (one call per node before
    ' the first step, at t = 0; results of that call are not used). After it the caller opens a
    ' vapour cavity when hp < zn(i) + vacio and writes the end heads and flows into h, q1, q2.
    ' A type without a Case here is refused before the run (Case Else): to model a type, add its
    ' Case.
    Private Function CondicionNudo(ByVal i As Integer, ByRef hp As Single, ByRef qx As Single) As Boolean
        Select Case tnudo(i)
            Case 0
                ' Junction, or an end, holding its external flow qn of the initial state.
                NudoCaudal(qn(i), hp, qx)
            Case 34
                NudoCaudal(ee(ijoe(i) + 1), hp, qx)
            Case 7
                NudoNivel(ee(ijoe(i) + 1), hp, qx)
            Case 8, 9, 35, 40
                NudoOrificio(i, hp, qx)
            Case 1 To 6, 10, 11, 12
                ' Protection devices: Form6.Dispositivos.vb.
                NudoDispositivo(i, hp, qx)
            Case 13 To 24, 32, 48
                ' Pumps: Form6.Bombas.vb.
                NudoBomba(i, hp, qx)
            Case 25, 26, 27
                ' Hydro plants: Form6.Turbinas.vb.
                NudoTurbina(i, hp, qx)
            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Types 0 and 34: the flow q leaves the network at the node.
    ''' </summary>
    Private Sub NudoCaudal(ByVal q As Single, ByRef hp As Single, ByRef qx As Single)
        qx = q
        hp = (sc - q) / sb
        Igualar(hp)
    End Sub

    ''' <summary>
    ''' Type 7: the head is the level hr; the reservoir takes what the pipes bring.
    ''' </summary>
    Private Sub NudoNivel(ByVal hr As Single, ByRef hp As Single, ByRef qx As Single)
        hp = hr
        qx = sc - hp * sb
        Igualar(hp)
    End Sub

    ''' <summary>
    ''' Types 8, 9, 35 and 40: outflow cd·√(hp - zn) to the air through an orifice; cd from the
    ''' nominal pressure head ee(j+5) and flow ee(j+6) (calpre1 sets them to the initial state),
    ''' through a valve for 9 (type ee(j+1), diameter ee(j+2) mm, opening by Form14's table) and 40
    ''' (opening from 0 at ee(j+3) s to full at ee(j+4) s, expected flow ee(j+7) l/s, which cu leaves
    ''' as it is, at pressure ee(j+8) m). Type 35 passes at most ee(j+6).
    ''' </summary>
    Private Sub NudoOrificio(ByVal i As Integer, ByRef hp As Single, ByRef qx As Single)
        Dim j As Integer = ijoe(i)
        Dim cd, x, y As Single

        Select Case tnudo(i)
            Case 9
                cd = Valvula(ee(j + 1), ee(j + 2), Apertura(j + 3, j + 8), ee(j + 6) / Math.Sqrt(ee(j + 5)))
            Case 40
                If t >= ee(j + 4) Then
                    x = 1
                ElseIf t > ee(j + 3) Then
                    x = (t - ee(j + 3)) / (ee(j + 4) - ee(j + 3))
                End If
                cd = Valvula(ee(j + 1), ee(j + 2), x, ee(j + 7) / 1000 / Math.Sqrt(ee(j + 8)))
            Case Else
                cd = ee(j + 6) / Math.Sqrt(ee(j + 5))
        End Select
        ' With y = √(hp - zn): sb y² + cd y - (sc - zn sb) = 0.
        x = sc - zn(i) * sb
        If cd > 0 And x > 0 Then
            y = (-cd + Math.Sqrt(cd * cd + 4 * sb * x)) / (2 * sb)
            qx = cd * y
            hp = zn(i) + y * y
        Else
            qx = 0
            hp = sc / sb
        End If
        If tnudo(i) = 35 And qx > ee(j + 6) Then
            qx = ee(j + 6)
            hp = (sc - qx) / sb
        End If
        Igualar(hp)
    End Sub

    ''' <summary>
    ''' Opening (0..1) at t of a valve from its Form14 table: ee(cuenta) rows of time ee(desde + 2p - 2)
    ''' and opening % ee(desde + 2p - 1), straight between rows, held before the first and after the
    ''' last; open without a table. Type 9 keeps its table at (j + 3, j + 8), 12 at (j + 9, j + 12),
    ''' 16 and 48 at (j + 40, j + 56).
    ''' </summary>
    Private Function Apertura(ByVal cuenta As Integer, ByVal desde As Integer) As Single
        Dim p As Integer
        If ee(cuenta) < 1 Then Return 1
        If t <= ee(desde) Then Return ee(desde + 1) / 100
        For p = 2 To CInt(ee(cuenta))
            If t <= ee(desde + 2 * p - 2) Then
                Return (ee(desde + 2 * p - 3) + (ee(desde + 2 * p - 1) - ee(desde + 2 * p - 3)) * (t - ee(desde + 2 * p - 4)) / (ee(desde + 2 * p - 2) - ee(desde + 2 * p - 4))) / 100
            End If
        Next
        Return ee(desde + 2 * ee(cuenta) - 1) / 100
    End Function

    ''' <summary>
    ''' Discharge coefficient of an orifice cd behind a valve of type tipo (the position Form9
    ''' stores, 1 for the first of tvalvula; 0 counts as the first) and diameter dmm (mm) at
    ''' opening tau: the valve adds its loss above the open state, K(tau) - K(1), by kvalv with the
    ''' conductance 1/√K straight between the 10 % rows (0 when closed).
    ''' </summary>
    Private Function Valvula(ByVal tipo As Integer, ByVal dmm As Single, ByVal tau As Single, ByVal cd As Single) As Single
        Dim m As Integer
        Dim c0, kv, av As Single
        tipo = Math.Max(0, tipo - 1)
        If tau <= 0 Then Return 0
        If tau >= 1 Then Return cd
        m = Int(tau * 10)
        If m > 0 Then c0 = 1 / Math.Sqrt(kvalv(tipo, m))
        kv = c0 + (1 / Math.Sqrt(kvalv(tipo, m + 1)) - c0) * (tau * 10 - m)
        kv = 1 / (kv * kv) - kvalv(tipo, 10)
        av = Math.PI * (dmm / 1000) ^ 2 / 4
        Return 1 / Math.Sqrt(1 / (cd * cd) + kv / (2 * g * av * av))
    End Function

End Class
