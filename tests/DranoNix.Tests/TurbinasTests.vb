' Моделиране with hydro plants: node types 25, 26 and 27 (Form6.Turbinas).
Public Class TurbinasTests
    Implements IDisposable

    ' The run leaves its discretisation and plotted nodes; the next Form1 needs them cleared.
    Public Sub Dispose() Implements IDisposable.Dispose
        Cerrar()
        dt = 0
        tfinal = 0
        nimpi(1) = 0
    End Sub

    ''' <summary>
    ''' The preset with node 1 a reservoir at level 100 and node 9 a plant of type tipo, set as
    ''' Form9 sets them (one turbine, 750 rpm, GD2 gd2 kg·m2, 90 % at 80 %, a stroke of tc s, 1 m
    ''' of losses at 280 l/s, tailwater 40 m); node 9 is plotted for 12 s, at full speed.
    ''' </summary>
    Private Function Planta(ByVal tipo As Integer, ByVal ns As Single, ByVal gd2 As Single, ByVal tc As Single) As Form1
        Dim f As Form1 = Principal()
        Dim f9 As New DranoNix.Form9
        Dim j As Integer
        dt = 0
        tnudo(1) = 7
        f9.CambiarTipoDeNodo(1, 0, 7)
        tnudo(9) = tipo
        f9.CambiarTipoDeNodo(9, 0, tipo)
        f9.Dispose()
        ee(ijoe(1) + 1) = 100
        For i As Integer = 1 To cnudo
            zn(i) = 95 - 5 * i
        Next
        j = ijoe(9)
        ee(j + 1) = 1
        ee(j + 2) = 750
        ee(j + 3) = gd2
        ee(j + 4) = 90
        ee(j + 5) = 80
        ee(j + 6) = 750
        ee(j + 8) = tc
        ee(j + 9) = 1
        ee(j + 10) = 280.26
        ee(j + 11) = 40
        ee(j + 21) = ns
        nimpi(1) = 9
        inn = 1
        tfinal = 12
        Rapidez = 100
        Return f
    End Function

    ''' <summary>
    ''' Runs Моделиране from the menu; returns the messages shown.
    ''' </summary>
    Private Function Modelirane(ByVal f As Form1) As List(Of String)
        Return Responder(Sub() f.MenuItem14.PerformClick())
    End Function

    Private Function Fila(ByVal segundos As Single) As Integer
        Return CInt(segundos / iinter)
    End Function

    <Fact>
    Public Sub VecTipo25ElNaporSubeAlCerrar()
        Dim f As Form1 = Planta(25, 200, 2000, 4)
        Assert.Empty(Modelirane(f))
        Assert.True(t >= 12)
        ' calpre1 gave the rated head and flow of the turbine.
        Assert.Equal(hn(9) - 40, ee(ijoe(9) + 13), 3)
        Assert.Equal(280.26, ee(ijoe(9) + 14), 1)
        ' The head rises while the vanes close, no flow is left once they are shut; on the grid
        ' the speed stays rated.
        Assert.True(grafico(Fila(2), 1) > grafico(0, 1) + 20)
        Assert.True(grafico(Fila(3.5), 1) > grafico(Fila(2), 1) + 20)
        Assert.True(qnt(Fila(2), 1) < qnt(0, 1))
        Assert.Equal(0, qnt(Fila(4.5), 1), 4)
        Assert.Equal(1, revoluc(Fila(3), 1))
    End Sub

    ''' <summary>
    ''' Off the grid, with the vanes closing slowly, the unit runs away: a slow runner (low
    ''' specific speed) takes less water as it speeds up and stops near 1.8 times the rated speed,
    ''' a fast one takes more and goes on. Form8 shows the speed in rpm.
    ''' </summary>
    <Fact>
    Public Sub VecTipo26SeEmbalaSegunSusRevolucionesEspecificas()
        For Each ns As Single In {110, 680}
            Dispose()
            Dim f As Form1 = Planta(26, ns, 300, 60)
            Assert.Empty(Modelirane(f))
            Assert.Equal(1, revoluc(0, 1))
            Assert.True(revoluc(Fila(1), 1) > 1.2)
            If ns = 110 Then
                Assert.InRange(revoluc(itg, 1), 1.75, 1.9)
                Assert.True(qnt(itg, 1) < 0.2 And grafico(itg, 1) > grafico(0, 1) + 10)
            Else
                Assert.True(revoluc(itg, 1) > 2.1)
                Assert.True(qnt(itg, 1) > 0.29)
            End If
        Next
        caso = 1
        Dim v As New DranoNix.Form8
        v.Show()
        v.MostrarTablaValores(1)
        Dim filas As DataRowCollection = CType(v.DataGrid1.DataSource, DataTable).Rows
        Assert.Equal(750, CSng(filas(0)("Обороти/мин")), 1)
        Assert.Equal(750 * revoluc(itg, 1), CSng(filas(itg)("Обороти/мин")), 0)
    End Sub

    ''' <summary>
    ''' Start-up from rest with no flow in the pipes: the vanes open, the head at the plant falls
    ''' while the water starts to move, the unit reaches the rated speed and is held there.
    ''' </summary>
    <Fact>
    Public Sub VecTipo27ArrancaHastaLasRevolucionesNominales()
        Dim f As Form1 = Planta(27, 250, 300, 4)
        For k As Integer = 1 To ctramo
            qo(k) = 0
        Next
        ee(ijoe(9) + 13) = 50
        ee(ijoe(9) + 14) = 300
        Assert.Empty(Modelirane(f))
        Assert.Equal(0, revoluc(0, 1))
        Assert.Equal(0, qnt(0, 1))
        Assert.Equal(100, grafico(0, 1), 3)
        Assert.True(grafico(Fila(2), 1) < 60)
        Assert.True(revoluc(Fila(4), 1) > revoluc(Fila(2), 1))
        Assert.True(qnt(Fila(4), 1) > qnt(Fila(2), 1))
        Assert.Equal(1, revoluc(itg, 1))
    End Sub

End Class
