' Моделиране with pump nodes: types 13 to 16, 32 and 48 (Form6.Bombas).
Public Class BombasTests
    Implements IDisposable

    ''' <summary>
    ''' Also puts back what Estacion and the runs set and Principal does not reset.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Cerrar()
        dt = 0
        tfinal = 0
        nimpi(2) = 0
    End Sub

    ''' <summary>
    ''' The preset chain with node 1 a pump station of type tipo, set as Form9 sets it (one pump,
    ''' 1450 rpm, GD2 60 kg·m2, the curve 0/280/400 l/s at 80/58/35 m and 0/80/70 %, 0.5 m of
    ''' losses at 280 l/s, sump at 0 m) and node 9 a reservoir at the level that matches it.
    ''' Nodes 1 and 5 are plotted.
    ''' </summary>
    Private Function Estacion(ByVal tipo As Integer) As Form1
        Dim f As Form1 = Principal()
        Dim f9 As New DranoNix.Form9
        Dim d() As Single = {1, 1450, 60, 3, 0, 280, 400, 0, 0, 0, 0, 0, 0, 0, 80, 58, 35, 0, 0, 0, 0, 0, 0, 0, 0, 80, 70}
        dt = 0
        tnudo(1) = tipo
        f9.CambiarTipoDeNodo(1, 0, tipo)
        tnudo(9) = 7
        f9.CambiarTipoDeNodo(9, 0, 7)
        f9.Dispose()
        For m As Integer = 0 To d.Length - 1
            ee(ijoe(1) + 1 + m) = d(m)
        Next
        ee(ijoe(1) + 35) = 0.5
        ee(ijoe(1) + 36) = 280
        ee(ijoe(9) + 1) = 49.95
        nimpi(1) = 1
        nimpi(2) = 5
        inn = 2
        tfinal = 30
        Rapidez = 100
        Return f
    End Function

    ''' <summary>
    ''' The station of node 1 moved to node 5 as an internal pump of type tipo, between
    ''' reservoirs at 10 m (node 1) and 50 m (node 9).
    ''' </summary>
    Private Sub Interna(ByVal tipo As Integer)
        Dim f9 As New DranoNix.Form9
        tnudo(5) = tipo
        f9.CambiarTipoDeNodo(5, 0, tipo)
        For m As Integer = 1 To 36
            ee(ijoe(5) + m) = ee(ijoe(1) + m)
        Next
        f9.CambiarTipoDeNodo(1, tnudo(1), 7)
        tnudo(1) = 7
        f9.Dispose()
        ee(ijoe(1) + 1) = 10
        ee(ijoe(9) + 1) = 50
    End Sub

    ''' <summary>
    ''' Runs the solver as Моделиране does (CU, calpre1, then Form6 from its initial state), storing
    ''' a row of grafico, qnt and revoluc at every step, without the live Form7; returns the Form6.
    ''' </summary>
    Private Function Correr() As DranoNix.Form6
        Dim v As New DranoNix.Form6
        Dim bf As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        CU()
        calpre1()
        Assert.True(GetType(DranoNix.Form6).GetMethod("Preparar", bf).Invoke(v, Nothing))
        iinter = dt
        For itg = 1 To CInt(tfinal / dt)
            t = itg * dt
            GetType(DranoNix.Form6).GetMethod("Paso1", bf).Invoke(v, Nothing)
            GetType(DranoNix.Form6).GetMethod("Guardar", bf).Invoke(v, {itg})
        Next
        itg = itg - 1
        rcu()
        Return v
    End Function

    Private Function Fila(ByVal segundos As Single) As Integer
        Return CInt(segundos / iinter)
    End Function

    ''' <summary>
    ''' The pump flow of node i at the end of the run (m3/s).
    ''' </summary>
    Private Function Caudal(ByVal v As DranoNix.Form6, ByVal i As Integer) As Double
        Return CType(GetType(DranoNix.Form6).GetField("qB", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(v), Double())(i)
    End Function

    ''' <summary>
    ''' Run from the menu: the pump trips, the head at it falls by about a Joukowsky
    ''' step (a ΔV/g = 420 · 0.645 / 9.81 = 28 m), the speed runs down, and the downsurge reaches
    ''' node 5 (8580 m at 420 m/s) after about 20 s.
    ''' </summary>
    <Fact>
    Public Sub Tipo14DesdeElMenu()
        Dim f As Form1 = Estacion(14)
        Assert.Empty(Responder(Sub() f.MenuItem14.PerformClick()))
        Assert.InRange(grafico(0, 1) - grafico(Fila(2), 1), 20, 35)
        Assert.True(revoluc(Fila(1), 1) < 0.8 And revoluc(Fila(5), 1) < revoluc(Fila(1), 1))
        Assert.True(Math.Abs(grafico(Fila(18), 2) - grafico(0, 2)) < 0.5)
        Assert.True(grafico(Fila(25), 2) < grafico(0, 2) - 20)
    End Sub

    ''' <summary>
    ''' A running pump holds the initial state that calpre1 gave it (its curve less the station's
    ''' losses), at full speed.
    ''' </summary>
    <Fact>
    Public Sub Tipo13SigueEnElEstadoInicial()
        Estacion(13)
        Correr()
        Assert.Equal(58 - 0.04 - 0.5, hn(1), 2)
        For s As Integer = 0 To itg
            Assert.True(Math.Abs(grafico(s, 1) - hn(1)) < 0.1)
            Assert.Equal(-0.28026, qnt(s, 1), 3)
            Assert.Equal(1, revoluc(s, 1))
        Next
    End Sub

    ''' <summary>
    ''' A tripping pump with a check valve (14) stops delivering within about a second and never
    ''' lets water back, so it only slows down; Form8 shows the speed in rpm. With the bypass of
    ''' 15 (100 mm) water runs back through it and turns the pump backwards.
    ''' </summary>
    <Fact>
    Public Sub Tipo14Y15ValvulaDeRetencionYBypass()
        Estacion(14)
        Correr()
        Assert.Equal(0, qnt(Fila(1.5), 1), 4)
        Assert.Equal(1, revoluc(0, 1))
        For s As Integer = 1 To itg
            Assert.True(qnt(s, 1) <= 0.0001)
            Assert.True(revoluc(s, 1) >= 0 And revoluc(s, 1) < revoluc(s - 1, 1))
        Next
        caso = 1
        Dim v As New DranoNix.Form8
        v.Show()
        v.MostrarTablaValores(1)
        Dim filas As DataRowCollection = CType(v.DataGrid1.DataSource, DataTable).Rows
        Assert.Equal(1450, CSng(filas(0)("Обороти/мин")), 1)
        Assert.Equal(1450 * revoluc(Fila(3), 1), CSng(filas(Fila(3))("Обороти/мин")), 0)

        Cerrar()
        Estacion(15)
        ee(ijoe(1) + 38) = 100
        Correr()
        Assert.True(qnt(Fila(10), 1) > 0.08)
        Assert.True(revoluc(itg, 1) < -0.3)
    End Sub

    ''' <summary>
    ''' The devices at the pump (the routines of types 1 to 4) cut the downsurge: an air vessel
    ''' (18: 2 m wide, water 3 m deep under 3 m of air) and a surge tower (20: 3 m wide) hold most
    ''' of the head at the pump and along the line; an open feed tank (21, level 35 m) holds it at
    ''' its level while it feeds.
    ''' </summary>
    <Fact>
    Public Sub Tipos18A21DispositivosCortanLaDepresion()
        For Each tipo As Integer In {18, 20, 21}
            Cerrar()
            Estacion(tipo)
            Dim j As Integer = ijoe(1)
            Dim d() As Single = {2000, 300, 0, 6, 0, 0, 3, 1.2}
            If tipo = 20 Then d = {3000, 500, 0, 40, 0, 0}
            If tipo = 21 Then d = {3000, 400, 30, 35}
            For m As Integer = 0 To d.Length - 1
                ee(j + 38 + m) = d(m)
            Next
            ee(j + 68) = 1
            ee(j + 71) = 5
            Correr()
            Assert.True(qnt(Fila(2), 1) < -0.04)
            If tipo = 21 Then
                Assert.InRange(grafico(Fila(2), 1), 34, 35.1)
            Else
                Assert.True(grafico(Fila(2), 1) > 50 And grafico(Fila(25), 2) > 45)
            End If
        Next
    End Sub

    ''' <summary>
    ''' A tripping pump with a programmed valve (16, a gate valve closing from 100 % to 0 in 10 s)
    ''' lets water back while the valve is open and none once it is shut.
    ''' </summary>
    <Fact>
    Public Sub Tipo16ValvulaProgramada()
        Estacion(16)
        Dim j As Integer = ijoe(1)
        ee(j + 38) = 300
        ee(j + 39) = 1
        ee(j + 40) = 2
        ee(j + 56) = 0
        ee(j + 57) = 100
        ee(j + 58) = 10
        ee(j + 59) = 0
        Correr()
        Assert.True(qnt(Fila(5), 1) > 0.05)
        For s As Integer = Fila(10.5) To itg
            Assert.Equal(0, qnt(s, 1))
        Next
    End Sub

    ''' <summary>
    ''' Internal pumps take no water from outside. 32 has a check valve; the valve of 48 shuts the
    ''' pump off at 5 s.
    ''' </summary>
    <Fact>
    Public Sub Tipos32Y48BombasInternas()
        Estacion(32)
        Interna(32)
        Dim v As DranoNix.Form6 = Correr()
        For s As Integer = 0 To itg
            Assert.Equal(0, qnt(s, 2))
        Next
        Assert.True(Caudal(v, 5) >= 0)
        Assert.True(revoluc(itg, 2) < 0.2)

        Cerrar()
        Estacion(48)
        Interna(48)
        Dim j As Integer = ijoe(5)
        ee(j + 38) = 300
        ee(j + 39) = 1
        ee(j + 40) = 2
        ee(j + 58) = 5
        ee(j + 57) = 100
        Assert.Equal(0, Caudal(Correr(), 5))
    End Sub

    ''' <summary>
    ''' Four-quadrant curves from Form14 (CurvasWHT(0), θ in radians from row 1) replace the
    ''' built-in ones: the same shape with twice the torque runs the pump down faster.
    ''' </summary>
    <Fact>
    Public Sub CurvasDelUsuarioEnCurvasWHT()
        Estacion(14)
        Correr()
        Dim lenta As Single = revoluc(Fila(3), 1)
        Dim PDC(3, 2) As Double
        For m As Integer = 1 To 3
            PDC(m, 0) = Math.PI * (m + 3) / 4
        Next
        PDC(1, 1) = 1.25 : PDC(2, 1) = 0.5 : PDC(3, 1) = -0.6
        PDC(1, 2) = 1.1 : PDC(2, 2) = 1 : PDC(3, 2) = -0.8
        CurvasWHT.Add(PDC)
        Try
            Cerrar()
            Estacion(14)
            Correr()
        Finally
            CurvasWHT.Clear()
        End Try
        Assert.True(revoluc(Fila(3), 1) < lenta - 0.1)
    End Sub

    ''' <summary>
    ''' cu converts the curve flows, the flow of the losses and the valve diameter of 48 to SI as
    ''' for the other pump types, and rcu brings them back.
    ''' </summary>
    <Fact>
    Public Sub CuYRcuConviertenElTipo48()
        Estacion(14)
        Interna(48)
        Dim j As Integer = ijoe(5)
        ee(j + 38) = 300
        CU()
        Assert.Equal(0.28, ee(j + 6), 5)
        Assert.Equal(0.28, ee(j + 36), 5)
        Assert.Equal(0.3, ee(j + 38), 5)
        Assert.Equal(0.8, ee(j + 26), 5)
        rcu()
        Assert.Equal(280, ee(j + 6), 3)
        Assert.Equal(300, ee(j + 38), 3)
    End Sub

End Class
