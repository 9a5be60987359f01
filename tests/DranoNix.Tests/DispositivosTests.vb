Public Class DispositivosTests
    Implements IDisposable

    Public Sub New()
        ReDim rmax(40), rmin(40)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Cerrar()
        ReDim rmax(40), rmin(40)
        lista.Clear()
        tfinal = 0
        vista = 0
        dt = 0
        cstra = 0
        For c As Integer = 1 To 14
            nimpi(c) = 0
        Next
    End Sub

    ' The preset run for d s through Моделиране: node 1 a reservoir at level nivel, node 9 a gate
    ' valve closing from 0.2 s to 10.2 s, node n of type tipo (0: none) with pares (slot, value).
    Private Function Correr(ByVal d As Single, ByVal nivel As Single, ByVal n As Integer, ByVal tipo As Integer, ByVal ParamArray pares() As Single) As Form1
        Cerrar()
        dt = 0
        Dim f As Form1 = Principal()
        tfinal = d
        Rapidez = 100
        Dim f9 As New Form9
        tnudo(1) = 7
        ee(ijoe(1) + 1) = nivel
        f9.CambiarTipoDeNodo(9, 0, 9)
        tnudo(9) = 9
        Dim j As Integer = ijoe(9)
        ee(j + 1) = 0
        ee(j + 2) = 532.6
        ee(j + 3) = 2
        ee(j + 8) = 0.2
        ee(j + 9) = 100
        ee(j + 10) = 10.2
        ee(j + 11) = 0
        If tipo > 0 Then
            f9.CambiarTipoDeNodo(n, tnudo(n), tipo)
            tnudo(n) = tipo
            For p As Integer = 0 To pares.Length - 2 Step 2
                ee(ijoe(n) + CInt(pares(p))) = pares(p + 1)
            Next
        End If
        nimpi(2) = 9
        nimpi(3) = n
        inn = 3
        Responder(Sub() f.MenuItem14.PerformClick())
        Return f
    End Function

    ' Highest and lowest head at the valve (column 2) or at the device node (column 3), from row s0.
    Private Function Pico(ByVal c As Integer, Optional ByVal s0 As Integer = 0) As Single
        Return Enumerable.Range(s0, itg + 1 - s0).Max(Function(s) grafico(s, c))
    End Function

    Private Function Valle(ByVal c As Integer) As Single
        Return Enumerable.Range(0, itg + 1).Min(Function(s) grafico(s, c))
    End Function

    <Fact>
    Public Sub CamaraYTorreCortanElGolpe()
        Correr(20, 100, 8, 0)
        Dim sin As Single = Pico(2) - hn(9)
        Assert.True(sin > 100)
        ' Air vessel: 1 of 4 m, connection 500 mm and 2 m, bottom 0, top 10, water at 4, n = 1.2.
        Correr(20, 100, 8, 1, 18, 1, 1, 4000, 2, 500, 36, 2, 3, 0, 4, 10, 23, 4, 8, 1.2)
        Assert.True(Pico(2) - hn(9) < 0.8 * sin)
        Assert.InRange(Pico(3) - hn(8), 0, 0.1 * sin)
        ' Surge tower of 3 m, connection 500 mm and 2 m, bottom 0, no losses.
        Correr(20, 100, 8, 2, 1, 3000, 2, 500, 36, 2, 3, 0)
        Assert.True(Pico(2) - hn(9) < 0.8 * sin)
        Assert.InRange(Pico(3) - hn(8), 0, 0.1 * sin)
    End Sub

    ' Form13 names a result as the other types of the same kind do: the feed tank's level at
    ' offset 17 is its lowest, and a tower's flow at offset 70 (as at 20 for type 2) runs into it.
    <Fact>
    Public Sub Form13NombraNivelesYDebitosComoLosDemasTipos()
        Principal()
        Dim f9 As New Form9
        f9.CambiarTipoDeNodo(1, tnudo(1), 3)
        tnudo(1) = 3
        f9.CambiarTipoDeNodo(9, tnudo(9), 19)
        tnudo(9) = 19
        ee(ijoe(1) + 17) = 1.5
        ee(ijoe(9) + 69) = 0.02
        ee(ijoe(9) + 70) = -0.01
        Dim v As New DranoNix.Form13
        v.Show()
        v.ResultadosPorTipoDeNodo(1)
        Assert.Equal("Мин. в.ниво (спрямо възела)", v.DataGridView2.Rows(0).Cells(0).Value)
        v.ResultadosPorTipoDeNodo(9)
        Dim filas = v.DataGridView2.Rows.Cast(Of DataGridViewRow)().ToDictionary(Function(r) CStr(r.Cells(0).Value), Function(r) CStr(r.Cells(1).Value))
        Assert.Equal("10.00 л/с", filas("Макс. дебит втичане към кулата"))
        Assert.Equal("20.00 л/с", filas("Макс. дебит изтичане от кулата"))
    End Sub

    <Fact>
    Public Sub AliviadorasAbrenSobreSuPresion()
        Correr(20, 100, 8, 0)
        Dim sin As Single = Pico(2)
        For Each tipo As Integer In {10, 11, 12}
            ' Shut below 300 m, so the run is the one without it; 11 and 12 at a node without
            ' outflow let nothing out through their orifice either.
            Correr(20, 100, 8, tipo, 1, 1, 2, 300, 3, 320, 4, 300)
            Assert.Equal(sin, Pico(2))
            ' Opening at 10 m above the initial pressure, full at 30 m with 300 l/s.
            Correr(20, 100, 8, tipo, 1, 1, 2, 104, 3, 124, 4, 300)
            Assert.True(Pico(2) < sin - 10)
            For s As Integer = 0 To itg
                Assert.Equal(grafico(s, 3) > 104.01, qnt(s, 3) > 0.0001)
            Next
        Next
        ' 12 as the closing valve itself (Form9 moves the valve and its table): the relief opens.
        Correr(20, 100, 9, 0)
        sin = Pico(2)
        Correr(20, 100, 9, 12, 1, 1, 2, 104, 3, 124, 4, 300)
        Assert.True(Pico(2) < sin - 10)
        ' Once the valve is shut only the relief lets water out.
        For s As Integer = CInt(10.3 / iinter) To itg
            Assert.Equal(grafico(s, 2) > 104.01, qnt(s, 2) > 0.0001)
        Next
    End Sub

    <Fact>
    Public Sub TanquesSostienenElNivel()
        Correr(20, 20, 7, 0)
        Assert.True(Valle(3) < 0)
        ' Open tank of 2 m, connection 300 mm, bottom 0, level 10: the head stays at 10 less the
        ' connection's velocity head.
        Correr(20, 20, 7, 3, 1, 2000, 2, 300, 3, 0, 12, 10)
        Assert.InRange(Valle(3), 9.5, 10)
        Assert.True(qnt.Cast(Of Single)().Where(Function(x, i) i Mod 15 = 3).Take(itg + 1).Min() < -0.05)
        ' Closed tank 2 m by 5 m from 10 to 12 m, two air valves of 100 mm: full, it feeds below 12.
        Correr(20, 20, 7, 4, 1, 2000, 2, 300, 3, 10, 4, 5, 5, 2, 6, 100)
        Assert.InRange(Valle(3), 10, 12)
        Assert.True(vmaxn(7) > 0 And qvmaxn(7) > 0)
    End Sub

    <Fact>
    Public Sub VentosasAdmitenAire()
        Dim cima(6) As Single
        For Each tipo As Integer In {5, 6}
            ' One valve of 100 mm at node 7 (elevation 0).
            Correr(30, 20, 7, tipo, 1, 1, 2, 100)
            Assert.InRange(Valle(3), -0.1, 0)
            For k As Integer = 6 To 7
                Assert.True(hmin(ijo(k) + If(k = 7, 1, puntos(k))) > -0.1)
            Next
            Assert.True(vmaxn(7) > 0 And qvmaxn(7) > 0)
            ' The highest head once air has come in.
            cima(tipo) = Pico(3, Enumerable.Range(0, itg + 1).First(Function(s) grafico(s, 3) < 0.01))
        Next
        ' Type 6 keeps the air as a cushion; type 5 lets it out and the columns meet.
        Assert.True(cima(6) < cima(5) - 5)
    End Sub

End Class
