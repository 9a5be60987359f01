' GarleNo's own windows, on the example's network (GarleNoEjemplo.Ejemplo.Llenar).
Public Class GarleNoTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Cerrar()
    End Sub

    ' Fills the example's network and lets GarleNo's Form8 solve it; returns the messages.
    Private Function Resolver(Optional ByVal sinCargaFija As Boolean = False) As List(Of String)
        GarleNoEjemplo.Ejemplo.Llenar()
        If sinCargaFija Then
            tnudo(1) = 0
            tnudo(2) = 0
        End If
        Return Responder(Sub() Call New GarleNo.Form8().Show())
    End Function

    ' The first solve alone, as Form8_Load runs it (ahcp, then ahai): h1 gets the starting heads
    ' (m), qo the flows that ahai derives from them (l/s) and k the section coefficients (SI).
    Private Sub Arrancar()
        Dim f8 As New GarleNo.Form8
        Dim invp(cnudo + 1), perm(cnudo), xenv(cnudo + 1) As Integer
        ReDim k(ctramo), h1(cnudo)
        iflag = 0
        cu()
        f8.ahcp(cnudo, ctramo, envsze, nudos, indice, cc, dia, TTRAMO, longi, tnudo, ee, ijoe, k, invp, perm, xenv, formula)
        f8.ahai(cnudo, ctramo, envsze, iflag, nudos, TTRAMO, indice, dia, longi, qdistr, k, zn, tnudo, ee, ijoe, invp, perm, xenv, h1, ket7)
        rcu()
        f8.Dispose()
    End Sub

    ' Value of a "Резултат"/"Стойност" row of Form13, without its unit.
    Private Function Valor(ByVal f As GarleNo.Form13, ByVal nombre As String) As Single
        For Each r As DataGridViewRow In f.DataGridView2.Rows
            If Trim(r.Cells(0).Value) = nombre Then Return CSng(Split(Trim(r.Cells(1).Value), " ")(0))
        Next
        Throw New Exception(nombre)
    End Function

    <Fact>
    Public Sub Form8ResuelveLaRedConContinuidadYManning()
        Dim textos As List(Of String) = Resolver()
        Assert.Equal(1, textos.Count)
        Assert.Contains("НОРМАЛНО ПОСТИГНАТО РЕШЕНИЕ", textos(0))
        Dim f8 As GarleNo.Form8 = Application.OpenForms.OfType(Of GarleNo.Form8)().First()
        Dim log As DataTable = f8.DataGridView1.DataSource
        Assert.InRange(log.Rows.Count, 2, 49)
        Assert.InRange(CSng(log.Rows(log.Rows.Count - 1)(2)), 0, 0.005)
        ' Continuity (l/s): В1, В2, В3 take 20, 25, 15; pump and reservoir give the 60.
        Assert.Equal(20, qo(1) - qo(2) - qo(4), 2)
        Assert.Equal(25, qo(2) - qo(5) - qo(3), 2)
        Assert.Equal(15, qo(3) + qo(4), 2)
        Assert.Equal(60, qo(1) - qo(5), 2)
        Assert.Equal(130, h1(1), 3)
        ' Manning: dh = 10.29 n² L Q² / D^(16/3), SI.
        For j As Integer = 1 To ctramo
            Dim d As Double = dia(indice(j)) / 1000
            Dim q As Double = qo(j) / 1000
            Dim dh As Double = 10.29 * cc(indice(j)) ^ 2 * longi(j) * q * Math.Abs(q) / d ^ (16 / 3)
            Assert.Equal(dh, h1(nudos(j, 1)) - h1(nudos(j, 2)), 2)
        Next
        textos = Responder(Sub() f8.Button1.PerformClick())
        Assert.Contains("Клипборда", textos(0))
        Assert.StartsWith("Итерации", Clipboard.GetText())
    End Sub

    <Fact>
    Public Sub Form8SinCargaFijaLoReportaYNoResuelve()
        Dim textos As List(Of String) = Resolver(True)
        Assert.Equal(1, textos.Count)
        Assert.Contains("НЕ Е ВЪЗМОЖНО ДА СЕ НАМЕРИ РЕШЕНИЕ", textos(0))
        Assert.Equal(0, Application.OpenForms.OfType(Of GarleNo.Form8)().First().DataGridView1.RowCount)
    End Sub

    ' A plain node whose only section is of type 3 (no coefficient) is the solver's first row:
    ' its zero pivot is reported like any other, and ahps does not run.
    <Fact>
    Public Sub Form8PrimerPivoteNuloSeReporta()
        GarleNoEjemplo.Ejemplo.Llenar()
        tnudo(1) = 0
        TTRAMO(5) = 3
        Dim textos As List(Of String) = Responder(Sub() Call New GarleNo.Form8().Show())
        Assert.Equal(1, textos.Count)
        Assert.Contains("НЕ Е ВЪЗМОЖНО ДА СЕ НАМЕРИ РЕШЕНИЕ", textos(0))
        Assert.Contains("Резерв.", textos(0))
        Assert.Equal(0, Application.OpenForms.OfType(Of GarleNo.Form8)().First().DataGridView1.RowCount)
    End Sub

    ' Section 5 as a check valve (type 2) towards the reservoir: the reservoir's head is higher, so
    ' the valve closes, and the pump alone feeds the 60 l/s.
    <Fact>
    Public Sub Form8ValvulaDeRetencionCerradaNoDaNaN()
        GarleNoEjemplo.Ejemplo.Llenar()
        TTRAMO(5) = 2
        Dim textos As List(Of String) = Responder(Sub() Call New GarleNo.Form8().Show())
        Assert.Contains("НОРМАЛНО ПОСТИГНАТО РЕШЕНИЕ", textos.Last())
        Assert.Equal(0, qo(5))
        Assert.Equal(60, qo(1), 1)
        Assert.InRange(h1(4), 60, 130)
    End Sub

    ' A pressure-reducing valve (type 4) enters the first solve as a fixed flow only, so the
    ' starting heads do not depend on its place in the section list.
    <Fact>
    Public Sub Form8ValvulaReductoraSinCoeficienteDeOtroTramo()
        GarleNoEjemplo.Ejemplo.Llenar()
        TTRAMO(1) = 4
        Arrancar()
        Dim primero() As Double = h1.Clone()
        GarleNoEjemplo.Ejemplo.Llenar()
        nudos(1, 1) = 4 : nudos(1, 2) = 1 : nudos(5, 1) = 2 : nudos(5, 2) = 3
        longi(1) = 1000 : longi(5) = 800
        TTRAMO(5) = 4
        Arrancar()
        For i As Integer = 3 To 5
            Assert.InRange(h1(i) - primero(i), -0.01, 0.01)
        Next
    End Sub

    ' A distributed off-take q (m³/s per m) on section 1 puts half of q·L on each end node in the
    ' first solve, and that section's flow Q at its start meets Manning's loss with off-take,
    ' dh = (Q³ − (Q − q·L)³) / (3·q·L·k²).
    <Fact>
    Public Sub Form8ArranqueConGastoDistribuido()
        GarleNoEjemplo.Ejemplo.Llenar()
        ee(ijoe(3) + 1) = 25
        Arrancar()
        Dim mitad() As Double = h1.Clone()
        GarleNoEjemplo.Ejemplo.Llenar()
        qdistr(1) = 0.01 / 800
        Arrancar()
        For i As Integer = 3 To 5
            Assert.InRange(h1(i) - mitad(i), -0.01, 0.01)
        Next
        Dim q As Double = qo(1) / 1000
        Dim dh As Double = (q ^ 3 - Math.Abs(q - 0.01) ^ 3) / (3 * 0.01 * k(1) ^ 2)
        Assert.InRange(dh - (h1(2) - h1(3)), -0.01, 0.01)
    End Sub

    ' AjustarGastos: a type 35 node in its normal state whose head is below its level gives no
    ' flow, also after one that does.
    <Fact>
    Public Sub AjustarGastosTipo35BajoSuNivelNoDaCaudal()
        cnudo = 3 : ctramo = 2
        tnudo = {0, 35, 35, 7}
        ijoe = {0, 0, 11, 22, 23}
        ReDim ee(23), qo(2), TTRAMO(2), nudos(2, 2)
        ee(11) = 0.002 : ee(22) = 0.002
        zn = {0, 10, 50, 0}
        h1 = {0, 30, 40, 30}
        nudos(1, 1) = 1 : nudos(1, 2) = 3 : nudos(2, 1) = 2 : nudos(2, 2) = 3
        Dim f8 As New GarleNo.Form8
        f8.AjustarGastos(ijoe, ee, tnudo, nudos, qo, h1, zn, cnudo, ctramo)
        Assert.Equal(-0.002 * Math.Sqrt(20), qo(1), 5)
        Assert.Equal(0, qo(2))
    End Sub

    ' errores counts each error once: a pipe with no diameter number, and a pump curve with two
    ' equal flows.
    <Fact>
    Public Sub ErroresCuentaCadaErrorUnaVez()
        GarleNoEjemplo.Ejemplo.Llenar()
        indice(2) = 0
        Dim textos As List(Of String) = Responder(Sub() errores())
        Assert.Equal(2, textos.Count)
        Assert.Contains("№ на диаметър = 0", textos(0))
        Assert.Contains("Брой грешки в данните = 1", textos(1))
        GarleNoEjemplo.Ejemplo.Llenar()
        ee(ijoe(2) + 6) = 0
        textos = Responder(Sub() errores())
        Assert.Contains("Еднакви дебити", textos(0))
        Assert.Contains("Брой грешки в данните = 1", textos.Last())
    End Sub

    ' Module1's resizing routines resize the caller's array and keep its values.
    <Fact>
    Public Sub RedimDeZaCambiaElArregloDelLlamador()
        Dim a(2, 10) As Single
        a(2, 10) = 7
        RedimPreserveZa(4, a)
        Assert.Equal(4, UBound(a, 1))
        Assert.Equal(7, a(2, 10))
        REDIMENza(4, 6, a)
        Assert.Equal(6, UBound(a, 1))
        Assert.Equal(7, a(2, 10))
    End Sub

    <Fact>
    Public Sub Form3Form4Form13MuestranLosResultados()
        Resolver()
        Dim f3 As New GarleNo.Form3
        f3.Show()
        Dim nodos As DataTable = f3.DataGrid1.DataSource
        Assert.Equal(20, CSng(nodos.Rows(2)("Дебит (л/с)")), 1)
        Assert.Equal(-60, CSng(nodos.Rows(0)("Дебит (л/с)")) + CSng(nodos.Rows(1)("Дебит (л/с)")), 1)
        Assert.Equal(h1(3) - zn(3), CSng(nodos.Rows(2)("Налягане (м)")), 1)
        Dim f4 As New GarleNo.Form4
        f4.Show()
        Dim tramos As DataTable = f4.DataGridView1.DataSource
        Assert.Equal(qo(1), CSng(tramos.Rows(0)("Дебит (л/с)")), 1)
        Assert.Equal(qo(1) / 1000 / (0.7854 * 0.3 ^ 2), CSng(tramos.Rows(0)("Скорост (м/с)")), 1)
        Assert.Equal(Math.Abs(h1(4) - h1(1)), CSng(tramos.Rows(4)("Загуба на напор (м)")), 1)
        ' Form13, pump node: head = node head - suction level + local loss ee35·(Q/ee36)², and
        ' power = 1000·Q·H/(1.02·efficiency %).
        Dim f13 As New GarleNo.Form13
        f13.Show()
        Dim q As Single = Valor(f13, "Дебит помпена станция")
        Dim i As Integer = ijoe(2)
        Assert.Equal(qo(1), q, 1)
        Dim hb As Single = Valor(f13, "Помпен напор")
        Assert.Equal(h1(2) - ee(i + 37) + ee(i + 35) * (q / ee(i + 36)) ^ 2, hb, 1)
        Dim ef As Single = Valor(f13, "Ефект. на помпата")
        Assert.InRange(ef, 70, 78)
        Assert.InRange(Valor(f13, "Смукателна височина"), 3.2, 4.5)
        Assert.Equal(q * hb / (1.02 * ef), Valor(f13, "Мощност помпа"), 0)
    End Sub

    ' Form13 on a network without special nodes opens with an empty list.
    <Fact>
    Public Sub Form13SinNodosEspecialesSeAbre()
        GarleNoEjemplo.Ejemplo.Llenar()
        tnudo(2) = 0
        Dim f13 As New GarleNo.Form13
        f13.Show()
        Assert.True(f13.Visible)
        Assert.Equal(0, f13.ListBox1.Items.Count)
    End Sub

    ' OK with a node name that is not in the node list names it and stays open, with no change
    ' recorded.
    <Fact>
    Public Sub Form11NodoQueNoExisteNoSeAcepta()
        GarleNoEjemplo.Ejemplo.Llenar()
        Dim f11 As New GarleNo.Form11
        f11.Show()
        HuboCambios = False
        CType(f11.DataGridView1.DataSource, DataTable).Rows(4)("До възел") = "Резерв"
        Dim textos As List(Of String) = Responder(Sub() f11.Button1.PerformClick())
        Assert.Equal(1, textos.Count)
        Assert.Contains("няма възел Резерв ", textos(0))
        Assert.True(f11.Visible)
        Assert.False(HuboCambios)
    End Sub

    ' DatosNodos: a type typed in the Тип column shows that type's description once the cell is
    ' left; the tenth point, typed into the new-row line and left as Tab leaves it, stays, and the
    ' adding of points ends.
    <Fact>
    Public Sub DatosNodosTipoEscritoYDecimoPunto()
        GarleNoEjemplo.Ejemplo.Llenar()
        ee(ijoe(2) + 4) = 9
        Dim dn As New GarleNo.DatosNodos
        dn.Show()
        Dim g As DataGridView = dn.DataGridView1
        g.CurrentCell = g(2, 2)
        g.BeginEdit(True)
        g.EditingControl.Text = "7"
        g.CurrentCell = g(1, 2)
        Assert.Equal(descn(7), g.Rows(2).Cells("Описание").Value)
        g.CurrentCell = g(1, 1)
        Dim c As DataGridView = dn.DataGridView3
        Assert.Equal(10, c.RowCount)
        c.Focus()
        For k As Integer = 0 To 2
            c.CurrentCell = c(k, 9)
            c.BeginEdit(True)
            c.EditingControl.Text = "60"
        Next
        c.CurrentCell = c(0, 10)
        Application.DoEvents()
        Assert.False(c.AllowUserToAddRows)
        Assert.Equal(10, c.RowCount)
        Assert.Equal(60.0F, c(2, 9).Value)
        ' The line went while the current cell stood in it: shown again, the ninth stored point
        ' stays a point and a new-row line follows it.
        g.CurrentCell = g(1, 0)
        g.CurrentCell = g(1, 1)
        Assert.Equal(10, c.RowCount)
        Assert.Equal(ee(ijoe(2) + 13), c(0, 8).Value)
    End Sub

    <Fact>
    Public Sub Form11YDatosNodosMuestranLosDatos()
        GarleNoEjemplo.Ejemplo.Llenar()
        Dim f11 As New GarleNo.Form11
        f11.Show()
        Assert.Equal(ctramo, CType(f11.DataGridView1.DataSource, DataTable).Rows.Count)
        Assert.Equal("Тръбопровод", f11.DataGridView1.Rows(0).Cells("Описание").Value)
        Assert.Equal(cindice, CType(f11.DataGridView2.DataSource, DataTable).Rows.Count)
        ' OK copies the unchanged grids back.
        Assert.Empty(Responder(Sub() f11.Button1.PerformClick()))
        Assert.Equal(4, nudos(5, 1))
        Assert.Equal(1, nudos(5, 2))
        Assert.Equal(0.011!, cc(2))
        Dim dn As New GarleNo.DatosNodos
        dn.Show()
        Assert.Equal(cnudo, CType(dn.DataGridView1.DataSource, DataTable).Rows.Count)
        dn.DataGridView1.CurrentCell = dn.DataGridView1(1, 1)
        Assert.Equal("Кота водно ниво (м)", dn.DataGridView2.Rows(3).Cells(0).Value)
        Assert.Equal(5, dn.DataGridView3.RowCount - 1)
        dn.DataGridView3.CurrentCell = dn.DataGridView3(1, 2)
        dn.DataGridView1.CurrentCell = dn.DataGridView1(1, 2)
        Assert.Equal(3, nodo)
        Assert.Equal(0, dn.DataGridView3.RowCount)
        Dim textos As List(Of String) = Responder(Sub() dn.Button2.PerformClick())
        Assert.Contains("демонстративна версия", textos(0))
    End Sub

End Class
