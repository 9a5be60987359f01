' Входни данни > За възлите: Form9 (names, types, elevations, parameters) and Form14 (closure laws)
' must leave every node's data in its own block of ee, where Form1.dnudose prints it.
Public Class DatosNodosTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Cerrar()
    End Sub

    Private Function Abrir(ByVal p As Form1) As Form9
        p.MenuItem8.PerformClick()
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of Form9)().Last()
    End Function

    ' Types the name Вi and the elevation 100 + i into every row, and type t(i) where given.
    Private Sub Llenar(ByVal f As Form9, ByVal ParamArray t() As Integer)
        For i As Integer = 1 To cnudo
            f.DataGridView1.Rows(i - 1).Cells(1).Value = "В" & i
            f.DataGridView1.Rows(i - 1).Cells(4).Value = 100 + i
            If i <= t.Length Then f.DataGridView1.Rows(i - 1).Cells(2).Value = t(i - 1)
        Next
    End Sub

    ' Form9 filled through Llenar with the types t, and OK pressed.
    Private Sub Guardar(ByVal p As Form1, ByVal ParamArray t() As Integer)
        Dim f As Form9 = Abrir(p)
        Llenar(f, t)
        Responder(Sub() f.Button2.PerformClick())
    End Sub

    Private Sub Ir(ByVal f As Form9, ByVal i As Integer)
        f.DataGridView1.CurrentCell = f.DataGridView1.Rows(i - 1).Cells(1)
        Application.DoEvents()
    End Sub

    Private Function Informe(ByVal p As Form1) As String
        Global.DranoNix.My.MyProject.Forms.Form10.TextBox1.Text = ""
        p.dnudose()
        Return Global.DranoNix.My.MyProject.Forms.Form10.TextBox1.Text
    End Function

    <Fact>
    Public Sub OKGuardaNombresКотиИТипове()
        Dim p As Form1 = Principal()
        Dim f As Form9 = Abrir(p)
        ' The rows must stay node order: no header click may sort them.
        For Each c As DataGridViewColumn In f.DataGridView1.Columns
            Assert.Equal(DataGridViewColumnSortMode.NotSortable, c.SortMode)
        Next
        ' Types typed and OK pressed at once still get their blocks rebuilt.
        Llenar(f, 0, 0, 9, 0, 40, 0, 7)
        Assert.Empty(Responder(Sub() f.Button2.PerformClick()))
        Assert.True(f.IsDisposed)
        Assert.Equal("В9", nudo(9))
        Assert.Equal(104.0F, zn(4))
        Assert.Equal(9, tnudo(3))
        Assert.Equal(40, tnudo(5))
        Assert.Equal(27, ijoe(4) - ijoe(3))
        Assert.Equal(8, ijoe(6) - ijoe(5))
        Assert.Equal(7 + 27 + 8, ijoe(cnudo + 1))
        Assert.Equal(ijoe(cnudo + 1), ee.GetUpperBound(0))

        ' Type 40's six rows go to fields 1 to 4, 7 and 8 of node 5, and node 6 keeps its field.
        ee(ijoe(6) + 1) = 55
        f = Abrir(p)
        Ir(f, 5)
        Assert.Equal(6, f.DataGridView2.RowCount)
        For r As Integer = 0 To 5
            f.DataGridView2.Rows(r).Cells(1).Value = CStr(r + 1)
        Next
        DejarDetalles(f)
        Assert.Equal({0, 1, 2, 3, 4, 0, 0, 5, 6}, Enumerable.Range(0, 9).Select(Function(k) CInt(ee(ijoe(5) + k))).ToArray())
        Assert.Equal(55.0F, ee(ijoe(6) + 1))
    End Sub

    <Fact>
    Public Sub ПразнаКлеткаСеОтказваБезЗагубаНаДанни()
        Dim p As Form1 = Principal()
        Guardar(p)
        Dim f As Form9

        f = Abrir(p)
        f.DataGridView1.Rows(6).Cells(1).Value = DBNull.Value
        f.DataGridView1.Rows(2).Cells(4).Value = 7
        Dim textos As List(Of String) = Responder(Sub() f.Button2.PerformClick())
        Assert.Single(textos)
        Assert.Contains("Остават непопълнени полета", textos(0))
        Assert.False(f.IsDisposed)
        ' A name cleared in the cell editor is refused too.
        f.DataGridView1.Rows(6).Cells(1).Value = "В7"
        f.DataGridView1.CurrentCell = f.DataGridView1(1, 3)
        f.DataGridView1.BeginEdit(True)
        f.DataGridView1.EditingControl.Text = ""
        f.DataGridView1.CurrentCell = f.DataGridView1(1, 4)
        Assert.Contains("Остават непопълнени полета", Responder(Sub() f.Button2.PerformClick()).Single())
        f.Button1.PerformClick()
        For i As Integer = 1 To cnudo
            Assert.Equal("В" & i, nudo(i))
            Assert.Equal(100.0F + i, zn(i))
        Next
    End Sub

    ' A type typed into the grid takes effect on the next cell as OK takes it: 40 is applied, a
    ' negative type is ignored.
    <Fact>
    Public Sub TipoEscritoEnLaRejillaSigueLasReglasDeOK()
        Dim p As Form1 = Principal()
        Dim f As Form9 = Abrir(p)
        For Each t As Integer In {40, -1}
            f.DataGridView1.CurrentCell = f.DataGridView1.Rows(2).Cells(2)
            f.DataGridView1.CurrentCell.Value = t
            Ir(f, 3)
        Next
        Assert.Equal(40, tnudo(3))
        Assert.Equal(8, ijoe(4) - ijoe(3))
        Assert.Equal(6, f.DataGridView2.RowCount)
    End Sub

    ' Closure law of node 4 kept through 9 -> 12 -> 9 while node 5's law stays untouched.
    <Fact>
    Public Sub ЗаконЗаЗатварянеОставаПриСмянаНаТипа()
        Dim p As Form1 = Principal()
        Guardar(p, 0, 0, 0, 9, 9)
        Dim f As Form9

        For Each nd As Integer In {4, 5}
            f = Abrir(p)
            Ir(f, nd)
            Dim l As New Form14
            l.Show()
            For k As Integer = 1 To 10
                l.DataGridView2.Rows.Add(CStr(k * nd), CStr(100 - k - nd))
            Next
            l.Button2.PerformClick()
            f.Button1.PerformClick()
        Next
        Dim antes As String = Informe(p)
        Assert.Contains(Format(40.0F, "####0.00") & vbTab & vbTab & Format(86.0F, "####0.00"), antes)

        For Each t As Integer In {12, 9}
            f = Abrir(p)
            f.DataGridView1.Rows(3).Cells(2).Value = t
            Responder(Sub() f.Button2.PerformClick())
            Assert.Equal(t, tnudo(4))
            Assert.Equal(cdn(t), ijoe(5) - ijoe(4))
            Dim texto As String = Informe(p)
            Dim n4 As Integer = texto.IndexOf("В4"), n5 As Integer = texto.IndexOf("В5")
            Assert.Equal(antes.Substring(antes.IndexOf("В5")), texto.Substring(n5))
            For k As Integer = 1 To 10
                Assert.Contains(Format(4.0F * k, "####0.00") & vbTab & vbTab & Format(96.0F - k, "####0.00"), texto.Substring(n4, n5 - n4))
            Next
        Next
        Assert.Equal(antes, Informe(p))
    End Sub

    ' With a comma decimal separator, the values Form9 and Form14 show with a period (Str) are read
    ' back unchanged, and a cell that is not a number does not stop Form14's OK halfway.
    <Fact>
    Public Sub ValoresConPuntoSeLeenEnCualquierCultura()
        Dim p As Form1 = Principal()
        Guardar(p, 0, 0, 0, 9)
        Dim f As Form9
        Dim j As Integer = ijoe(4)
        ee(j + 2) = 532.6
        ee(j + 3) = 1
        ee(j + 8) = 1.5
        ee(j + 9) = 50
        Dim cultura As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("bg-BG")
        Try
            f = Abrir(p)
            Ir(f, 4)
            DejarDetalles(f)
            Dim l As New Form14
            l.Show()
            l.DataGridView2.Rows.Add("абв", "0")
            l.Button2.PerformClick()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = cultura
        End Try
        Assert.Equal({532.6F, 2, 1.5F, 50, 0, 0}, {ee(j + 2), ee(j + 3), ee(j + 8), ee(j + 9), ee(j + 10), ee(j + 11)})
    End Sub

    ' A growing block starts its new fields at zero, and later nodes keep their values.
    <Fact>
    Public Sub РастящБлокНеКопираЧуждиПолета()
        Dim p As Form1 = Principal()
        Guardar(p, 0, 4)
        Dim f As Form9
        For k As Integer = 1 To 13
            ee(ijoe(2) + k) = k
        Next
        ee(ijoe(3) + 1) = 33

        f = Abrir(p)
        f.CambiarTipoDeNodo(2, 4, 2)
        Assert.Equal(36, ijoe(3) - ijoe(2))
        For k As Integer = 1 To 36
            Assert.Equal(If(k <= 13, k, 0), CInt(ee(ijoe(2) + k)))
        Next
        Assert.Equal(33.0F, ee(ijoe(3) + 1))
        Assert.Equal(ijoe(cnudo + 1), ee.GetUpperBound(0))
    End Sub

    <Fact>
    Public Sub ИнформеНомбраЕлТипоДеВалвулаЕлегидо()
        Dim p As Form1 = Principal()
        Guardar(p, 0, 0, 9)
        Dim f As Form9 = Abrir(p)
        Ir(f, 3)
        f.DataGridView2.Rows(0).Cells(1).Value = tvalvula(6)
        f.DataGridView2.Rows(1).Cells(1).Value = "300"
        DejarDetalles(f)
        Dim texto As String = Informe(p)
        Assert.Contains("Тип спирателен кран = Игла", texto)
        Assert.Contains("БРОЙ СПЕЦИАЛНИ ВЪЗЛИ 1", texto)
    End Sub

    ' Type 16 shows its seventh valve type (Игла) again, so leaving the grid keeps it.
    <Fact>
    Public Sub Tipo16MuestraElSeptimoTipoDeValvula()
        Dim p As Form1 = Principal()
        Guardar(p, 16)
        Dim f As Form9 = Abrir(p)
        Ir(f, 1)
        f.DataGridView2.Rows(7).Cells(1).Value = tvalvula(6)
        DejarDetalles(f)
        Ir(f, 2)
        Ir(f, 1)
        Assert.Equal(tvalvula(6), f.DataGridView2.Rows(7).Cells(1).Value)
        DejarDetalles(f)
        Assert.Equal(7.0F, ee(ijoe(1) + 39))
    End Sub

    ' The curve typed as the keys give it (each value in the cell editor, the current cell moved on
    ' as Tab moves it, the last value left in the editor, then focus to the node grid) keeps every
    ' point, also one typed into the new-row line after the node is shown again. The curve grid is
    ' emptied when a node without a curve is shown.
    <Fact>
    Public Sub CurvaEscritaEnLaRejillaGuardaTodosLosPuntos()
        Dim p As Form1 = Principal()
        Guardar(p, 14)
        Dim f As Form9 = Abrir(p)
        Ir(f, 1)
        Dim g As DataGridView = f.DataGridView3
        Assert.Equal(3, g.RowCount - 1)
        Dim escribir As Action(Of Integer, Single()) = Sub(fila, v)
                                                           g.Focus()
                                                           For k As Integer = 0 To v.Length - 1
                                                               g.CurrentCell = g.Rows(fila + k \ 3).Cells(k Mod 3)
                                                               g.BeginEdit(True)
                                                               g.EditingControl.Text = CStr(v(k))
                                                           Next
                                                       End Sub
        escribir(0, {0, 80, 0, 200, 72, 75, 280, 65, 82, 350, 55, 78})
        f.DataGridView1.Focus()
        Ir(f, 9)
        Ir(f, 1)
        Assert.Equal(4.0F, ee(ijoe(1) + 4))
        Assert.Equal({350.0F, 55.0F, 78.0F}, {ee(ijoe(1) + 8), ee(ijoe(1) + 18), ee(ijoe(1) + 28)})
        ' A point whose head editor is left empty is stored, the empty head skipped.
        escribir(4, {400})
        g.CurrentCell = g.Rows(4).Cells(1)
        g.BeginEdit(True)
        f.DataGridView1.Focus()
        Assert.Equal({5.0F, 400.0F}, {ee(ijoe(1) + 4), ee(ijoe(1) + 9)})
        escribir(4, {400, 40, 60})
        g.CurrentCell = g.Rows(0).Cells(0)
        f.DataGridView1.Focus()
        Ir(f, 2)
        Assert.Equal(0, g.RowCount)
        Ir(f, 1)
        Assert.Equal(5, g.RowCount - 1)
        Assert.Equal(40.0F, ee(ijoe(1) + 19))
        ' An 11th point typed (the grid warns) and moved on from: the new-row line goes, the point
        ' stays, and leaving keeps ten points.
        escribir(5, {450, 35, 55, 500, 30, 50, 550, 25, 45, 600, 20, 40, 650, 10, 30})
        Responder(Sub()
                      escribir(10, {700, 5, 20})
                      g.CurrentCell = g.Rows(11).Cells(0)
                      Application.RaiseIdle(EventArgs.Empty)
                  End Sub)
        Assert.False(g.AllowUserToAddRows)
        Assert.Equal(11, g.RowCount)
        Assert.Equal(700.0F, g(0, 10).Value)
        Assert.Contains("над 10 точки", Responder(Sub() f.DataGridView1.Focus()).Last())
        Assert.Equal(10.0F, ee(ijoe(1) + 4))
        ' Shown again, the curve has its ten points, the last one too.
        Responder(Sub() Ir(f, 2))
        Ir(f, 1)
        Assert.Equal(10, g.RowCount)
        Assert.Equal(650.0F, g(0, 9).Value)
    End Sub

    ' Type 16's last row opens Form14 on the four-quadrant curves: with none loaded, "Да" keeps the
    ' built-in curves and "Не" asks for them; with a table in CurvasWHT(0), Form14 shows it.
    <Fact>
    Public Sub CurvasDeCuatroCuadrantesSeAbrenDesdeElTipo16()
        Dim p As Form1 = Principal()
        Guardar(p, 16)
        Dim f As Form9
        CurvasWHT.Clear()
        f = Abrir(p)
        Ir(f, 1)
        Assert.Equal(10, f.DataGridView2.RowCount)
        Dim boton As Action = Sub() Clic(f.DataGridView2, 9)
        Dim fs = Global.DranoNix.My.MyProject.Forms
        Assert.Single(Responder(boton, DialogResult.Yes))
        Assert.False(Application.OpenForms.OfType(Of Form14)().Any())
        Assert.Equal(2, Responder(boton, DialogResult.No).Count)
        Assert.True(fs.Form14.Visible)
        fs.Form14.Close()
        CurvasWHT.Add(New Double(,) {{0, 0, 0}, {0, 1, 1}, {Math.PI, -1, -1}})
        Assert.Empty(Responder(boton))
        Assert.Equal(Math.PI, CDbl(fs.Form14.DataGridView2.Rows(1).Cells(0).Value), 5)
        CurvasWHT.Clear()
    End Sub

    ' The report prints each device field from the slot its Form9 row writes.
    <Fact>
    Public Sub InformeLeeLosCamposDeLosDispositivosDeBomba()
        Dim p As Form1 = Principal()
        Guardar(p, 20, 21, 23, 3)
        Dim f As Form9 = Abrir(p)
        For Each c As Integer() In {New Integer() {1, 9}, New Integer() {2, 9}, New Integer() {3, 6}, New Integer() {4, 3}}
            Ir(f, c(0))
            f.DataGridView2.Rows(c(1)).Cells(1).Value = CStr(10 + c(0))
            DejarDetalles(f)
        Next
        Dim texto As String = Informe(p)
        Assert.Contains("Кота дъно водна кула = " & Format(11.0F, "###0.00") & " м", texto)
        Assert.Contains("Кота работно водно ниво в резервоара = " & Format(12.0F, "####0.00") & " м", texto)
        Assert.Contains("Брой удароубиватели = 13", texto)
        Assert.Contains("Кота работно водно ниво в резервоара = " & Format(14.0F, "###0.00") & " м", texto)
    End Sub

End Class
