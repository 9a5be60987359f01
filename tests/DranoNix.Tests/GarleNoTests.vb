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
        Assert.Equal(5, CType(dn.DataGridView3.DataSource, DataTable).Rows.Count)
        dn.DataGridView3.CurrentCell = dn.DataGridView3(1, 2)
        dn.DataGridView1.CurrentCell = dn.DataGridView1(1, 2)
        Assert.Equal(3, nodo)
        Assert.Null(dn.DataGridView3.DataSource)
        Dim textos As List(Of String) = Responder(Sub() dn.Button2.PerformClick())
        Assert.Contains("демонстративна версия", textos(0))
    End Sub

End Class
