' Начални условия (Form3, Form4, DErrorCH) and Дисктеризация (Form2).
Public Class CondicionesInicialesTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Cerrar()
    End Sub

    ''' <summary>
    ''' The preset with node 1 a type-7 reservoir at level 100 and node 9 a type-9 valve, set as
    ''' Form9 sets them; elevations fall from 90 to 50 m.
    ''' </summary>
    Private Function RedConDeposito() As Form1
        Dim f As Form1 = Principal()
        Dim f9 As New DranoNix.Form9
        tnudo(1) = 7
        f9.CambiarTipoDeNodo(1, 0, 7)
        tnudo(9) = 9
        f9.CambiarTipoDeNodo(9, 0, 9)
        f9.Dispose()
        ee(ijoe(1) + 1) = 100
        For i As Integer = 1 To cnudo
            zn(i) = 95 - 5 * i
        Next
        Return f
    End Function

    ' Manning in its textbook form: hf = 10.29 n² L Q² / D^(16/3).
    Private Function Manning(ByVal k As Integer) As Double
        Return 10.2936 * 0.009 ^ 2 * longi(k) * 0.28026 ^ 2 / (dia(indice(k)) / 1000) ^ (16 / 3)
    End Function

    <Fact>
    Public Sub PorVazliEnLaRedInicialAvisaDelDebitoYDeQueNadieFijaElNapor()
        Dim f As Form1 = Principal()
        Dim textos As List(Of String) = Responder(Sub() f.MenuItem11.PerformClick())
        Assert.Single(Application.OpenForms.OfType(Of DranoNix.Form3)())
        ' Node 1: flow out of a plain junction and no fixed head; node 9: flow in.
        Assert.Equal(3, textos.Count)
        Assert.Contains("Външен дебит", textos(0))
        Assert.Contains("Няма възел, който да задава напора", textos(1))
        Assert.Contains("Външен дебит", textos(2))
        ' Carried from the first node: heads fall by the Manning losses.
        Assert.Equal(0, hn(1))
        For k As Integer = 1 To ctramo
            Assert.Equal(Manning(k), perd(k), 2)
            Assert.Equal(hn(k) - perd(k), hn(k + 1), 3)
        Next
    End Sub

    <Fact>
    Public Sub PorUchastaciConDepositoYCranEsCoherente()
        Dim f As Form1 = RedConDeposito()
        Dim total As Double = 0
        Assert.Empty(Responder(Sub() f.MenuItem12.PerformClick()))
        Dim v As DranoNix.Form4 = Application.OpenForms.OfType(Of DranoNix.Form4)().Single()
        ' Every column of the table has a style, so the diameters are shown.
        Dim estilo As DataGridTableStyle = v.DataGrid1.TableStyles("TablaTramos")
        Assert.Equal(CType(v.DataGrid1.DataSource, DataTable).Columns.Count, estilo.GridColumnStyles.Count)
        Assert.Equal(CInt(0.5 * 4 * v.Font.GetHeight), estilo.GridColumnStyles("Тип").Width)
        For k As Integer = 1 To ctramo
            total += Manning(k)
        Next
        Assert.Equal(100 - total, hn(9), 2)
        ' Nominal head and flow of the valve come from the initial state, so errores passes.
        Assert.Equal(hn(9) - zn(9), ee(ijoe(9) + 5), 3)
        Assert.Equal(280.26, ee(ijoe(9) + 6), 2)
        Dim n As Integer = -1
        Assert.Empty(Responder(Sub() n = errores()))
        Assert.Equal(0, n)
        ' Ho is the same in either unit state.
        Dim ho(cnudo) As Single
        CalcularHo(cnudo, ctramo, ho)
        Assert.Equal(hn(9), ho(9))
    End Sub

    <Fact>
    Public Sub DErrorCHHallaNapoesIncompatiblesYPresionNegativa()
        Dim f As Form1 = RedConDeposito()
        Dim flag As Short = 0
        Dim f9 As New DranoNix.Form9
        ' A second reservoir at the other end, at the same level: the losses cannot be met.
        tnudo(9) = 7
        f9.CambiarTipoDeNodo(9, 9, 7)
        f9.Dispose()
        ee(ijoe(9) + 1) = 100
        zn(5) = 120
        cu()
        calpre1()
        rcu()
        Dim textos As List(Of String) = Responder(Sub() DErrorCH(0, flag))
        Assert.Equal(2, textos.Count)
        Assert.Contains("Отрицателно налягане", textos(0))
        Assert.Contains("Несъвместими напори", textos(1))
        ' Before the simulation the user may go on; only "Не" stops at the first problem.
        Assert.Equal(2, Responder(Sub() DErrorCH(1, flag), DialogResult.Yes).Count)
        Assert.Equal(1, flag)
        Assert.Single(Responder(Sub() DErrorCH(1, flag), DialogResult.No))
        Assert.Equal(0, flag)
    End Sub

    <Fact>
    Public Sub PerdidasHazenWilliamsYDarcyWeisbach()
        Dim f As Form1 = Principal()
        Dim d As Double = 0.7437, q As Double = 0.28026, fr As Double
        cc(1) = 120
        formula = "H"
        cu()
        calpre1()
        rcu()
        ' Textbook Hazen-Williams: hf = 10.67 L Q^1.852 / (C^1.852 D^4.87); this program's
        ' constant differs by about 2 % in Q.
        Assert.InRange(perd(1) / (10.67 * 1280 * q ^ 1.852 / (120 ^ 1.852 * d ^ 4.87)), 0.95, 1.05)
        ' Darcy-Weisbach with 0.1 mm roughness and the Swamee-Jain friction factor at this flow.
        cc(1) = 0.1
        formula = "D"
        cu()
        calpre1()
        rcu()
        fr = 0.25 / Math.Log10(0.0001 / (3.7 * d) + 5.74 / (q / (0.7854 * d) / 0.000001) ^ 0.9) ^ 2
        Assert.Equal(fr * 1280 / d * (q / (0.7854 * d ^ 2)) ^ 2 / 19.62, perd(1), 3)
    End Sub

    <Fact>
    Public Sub BombaFijaElNaporYTurbinaRecibeSusValoresNominales()
        Dim f As Form1 = Principal()
        Dim f9 As New DranoNix.Form9
        tnudo(1) = 13
        f9.CambiarTipoDeNodo(1, 0, 13)
        tnudo(9) = 25
        f9.CambiarTipoDeNodo(9, 0, 25)
        f9.Dispose()
        ' One pump, curve H = 60 - 100 Q² (Q in m3/s) through three points, sump level 20 m.
        Dim j As Integer = ijoe(1)
        ee(j + 1) = 1
        ee(j + 4) = 3
        ee(j + 5) = 0 : ee(j + 6) = 200 : ee(j + 7) = 400
        ee(j + 15) = 60 : ee(j + 16) = 56 : ee(j + 17) = 44
        ee(j + 37) = 20
        ' Two turbines, tail water at 10 m.
        j = ijoe(9)
        ee(j + 1) = 2
        ee(j + 11) = 10
        cu()
        calpre1()
        rcu()
        Assert.Equal(20 + 60 - 100 * 0.28026 ^ 2, hn(1), 2)
        Assert.Equal(hn(9) - 10, ee(j + 13), 3)
        Assert.Equal(280.26 / 2, ee(j + 14), 2)
        ' Neither node may be blamed for its flow; the heads are absolute.
        Dim flag As Short
        Assert.Empty(Responder(Sub() DErrorCH(0, flag)))
    End Sub

    <Fact>
    Public Sub ModeliraneSeDetieneConNe()
        Dim f As Form1 = Principal()
        Assert.Single(Responder(Sub() f.MenuItem14.PerformClick(), DialogResult.No))
        Assert.Empty(Application.OpenForms.OfType(Of DranoNix.Form6)())
    End Sub

    <Fact>
    Public Sub DiskretizaciaProponeYRecalcula()
        Dim f As Form1 = Principal()
        cstra = 0
        Assert.Empty(Responder(Sub() f.MenuItem17.PerformClick()))
        Dim v As DranoNix.Form2 = Application.OpenForms.OfType(Of DranoNix.Form2)().Single()
        ' Pipe 4 has the largest L/a; no wave speed changes by more than 5 %.
        Assert.Equal("4", v.Label3.Text)
        Assert.True(cstra > 0)
        Assert.Equal(Str(cstra), v.TextBox1.Text)
        Assert.Equal(3500 / 420 / cstra, dt, 4)
        For k As Integer = 1 To ctramo
            Assert.InRange(acor(k) / a(indice(k)), 0.95, 1.05)
        Next
        v.TextBox1.Text = "20"
        v.Button1.PerformClick()
        Assert.Equal(20, cstra)
        Assert.Equal(3500 / 420 / 20, dt, 4)
        Assert.Equal(CStr(cpunto - ctramo), v.Label5.Text)
        ' No step at all is refused as a value above cstrmax is.
        v.TextBox1.Text = "0"
        v.Button1.PerformClick()
        Assert.Equal(20, cstra)
        Assert.Equal(Str(20), v.TextBox1.Text)
        ' A zero-length pipe of the set without a wave speed differs by 0 %, as on loading.
        longi(8) = 0
        indice(8) = 0
        v.TextBox1.Text = "20"
        v.Button1.PerformClick()
        Assert.Equal(0, CType(v.DataGrid1.DataSource, DataTable).Rows(7)("Разлика (%)"))
    End Sub

    <Fact>
    Public Sub CstrmaxEsElMayorQueCabeEnDimen()
        Dim f As Form1 = Principal()
        Dim cm, man As Integer
        Dim lam As Single
        dimen = 200
        cstra = 0
        Detcstrmax(cm, lam, man)
        Assert.InRange(cstra, 1, cm)
        cstra = cm
        Detcstrmax(cm, lam, man)
        Assert.True(cpunto <= 200)
        ' One step more no longer fits.
        Dim tope As Integer = cm
        dimen = 32767
        cstra = tope + 1
        Detcstrmax(cm, lam, man)
        Assert.Equal(tope + 1, cstra)
        Assert.True(cpunto > 200)
    End Sub

End Class
