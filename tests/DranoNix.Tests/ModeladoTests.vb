''' <summary>
''' These tests run the transient model of the preset network through menu item 14 and read its
''' results from module arrays. They cover route and node choice in Form5, a paused run that stays
''' at steady state, the result tables, route chart and report, the surge from a valve closure,
''' cavitation limits, orifice and flow-limiting nodes, and a node type with no model. Preset and
''' Cierre set module state (tfinal, Rapidez, tnudo, ee, nimpi, inn) before Modelar clicks the item,
''' and Responder answers its messages. grafico and qnt hold one row per step from 0 to itg, 15
''' columns a row.
''' </summary>
Public Class ModeladoTests
    Implements IDisposable

    ''' <summary>
    ''' Principal resets t, cstra, dt, lista, rmax and rmin, but not these run settings, so each
    ''' test's changes are cleared here.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Cerrar()
        tfinal = 0
        vista = 0
        dt = 0
        cstra = 0
        tramoF3 = 0
        For c As Integer = 1 To 14
            nimpi(c) = 0
        Next
    End Sub

    ' The preset, duration d s, full speed.
    Private Function Preset(ByVal d As Single) As Form1
        Dim f As Form1 = Principal()
        tfinal = d
        Rapidez = 100
        Return f
    End Function

    ' Node 1 a reservoir at level nivel, node 9 a gate valve of the pipe's diameter closing from
    ' full to shut between 0.2 s and 1.2 s (as Form9 and Form14 store them).
    Private Sub Cierre(ByVal nivel As Single)
        Dim j As Integer
        tnudo(1) = 7
        ee(ijoe(1) + 1) = nivel
        Dim f9 As New Form9
        ' Form9's type change runs with the old type 0 before tnudo is set, as Form9 does it, so
        ' node 9 gets its block in ee.
        f9.CambiarTipoDeNodo(9, 0, 9)
        tnudo(9) = 9
        j = ijoe(9)
        ee(j + 1) = 0
        ' 532.6 is the valve diameter, matching the 0.5326 m pipe diameter used for v0 in
        ' CierreDaJoukowskyConReservorioFijo.
        ee(j + 2) = 532.6
        ee(j + 3) = 2
        ee(j + 8) = 0.2
        ee(j + 9) = 100
        ee(j + 10) = 1.2
        ee(j + 11) = 0
        ' The valve becomes column 2 of grafico and qnt, with inn = 2 as Form5 leaves it when two
        ' nodes are chosen.
        nimpi(2) = 9
        inn = 2
    End Sub

    Private Function Modelar(ByVal f As Form1) As List(Of String)
        Return Responder(Sub() f.MenuItem14.PerformClick())
    End Function

    <Fact>
    Public Sub Form5GuardaRutaNudosDuracionYVista()
        Dim f As Form1 = Preset(0)
        Responder(Sub() f.MenuItem18.PerformClick())
        Dim v As Form5 = Application.OpenForms.OfType(Of Form5)().Single()
        ' The default route is sections 1 to 8 forward.
        Assert.Equal("1 2 3 4 5 6 7 8", v.TextBox1.Text)
        Assert.True(v.CheckedListBox1.GetItemChecked(0))
        ' A minus sign runs a section backwards. -2 goes from node 3 to 2 and -1 from 2 to 1, so
        ' section 3, which leaves node 3, does not continue the route.
        v.TextBox1.Text = "-2 -1 3"
        Assert.Contains("не продължава", Responder(Sub() v.Button1.PerformClick()).Single())
        ' Commas are taken as separators, since the route passes now; with item 0 unchecked, OK is
        ' refused with a message naming the range 1 to 14.
        v.TextBox1.Text = "-3, -2 -1"
        v.CheckedListBox1.SetItemChecked(0, False)
        Assert.Contains("от 1 до 14", Responder(Sub() v.Button1.PerformClick()).Single())
        v.CheckedListBox1.SetItemChecked(8, True)
        v.CheckedListBox1.SetItemChecked(2, True)
        v.TextBox2.Text = "2.5"
        v.RadioButton2.Checked = True
        Assert.Empty(Responder(Sub() v.Button1.PerformClick()))
        Assert.Equal({-3, -2, -1}, lista.ToArray())
        ' Nodes 3 and 9 (items 2 and 8) fill nimpi from slot 2 in list order.
        Assert.Equal({0, 3, 9, 0}, nimpi.Take(4).ToArray())
        Assert.Equal(2, inn)
        Assert.Equal(2.5F, tfinal)
        Assert.Equal(4, vista)
    End Sub

    <Fact>
    Public Sub PresetSeQuedaEnEstadoInicialConPausa()
        Dim f As Form1 = Preset(3)
        Rapidez = 99
        Dim t1 As Single = -1, t2 As Single = -2, pasos As Integer = 0
        Dim reloj As New Timer With {.Interval = 40}
        ' The tick acts only once Form7 is open and time has started. The first tick pauses
        ' through BeginInvoke, so the click runs after the tick returns. The second tick records
        ' t, and the fourth records it again and resumes.
        AddHandler reloj.Tick, Sub()
                                   Dim v As Form7 = Application.OpenForms.OfType(Of Form7)().FirstOrDefault()
                                   If v Is Nothing OrElse t <= 0 Then Exit Sub
                                   pasos += 1
                                   If pasos = 1 Then
                                       v.BeginInvoke(Sub() v.Button1.PerformClick())
                                   ElseIf pasos = 2 Then
                                       t1 = t
                                   ElseIf pasos = 4 Then
                                       t2 = t
                                       Assert.Equal("Продължаване", v.Button1.Text)
                                       v.Button1.PerformClick()
                                   End If
                               End Sub
        reloj.Start()
        Modelar(f)
        reloj.Stop()
        ' Equal times prove that no step ran while paused.
        Assert.Equal(t1, t2)
        Assert.True(terminar)
        Assert.True(t >= 3 And itg > 0)
        Dim ho(cnudo) As Single
        CalcularHo(cnudo, ctramo, ho)
        For k As Integer = 1 To ctramo
            For p As Integer = 1 To puntos(k)
                ' With no disturbance, each point stays at the straight line between its end
                ' nodes' steady heads. Point p of puntos(k) lies at fraction (p-1)/(puntos(k)-1):
                ' p = 1 gives the start node, and p = puntos(k) gives the end node.
                Dim hi As Single = ho(nudos(k, 1)) + (ho(nudos(k, 2)) - ho(nudos(k, 1))) * (p - 1) / (puntos(k) - 1)
                Assert.InRange(hmax(ijo(k) + p) - hi, -0.01, 0.01)
                Assert.InRange(hmin(ijo(k) + p) - hi, -0.01, 0.01)
            Next
        Next
        Assert.Equal(ho(1), grafico(itg, 1), 2)
        Assert.Equal(-0.28026, qnt(itg, 1), 4)
    End Sub

    <Fact>
    Public Sub ResultadosPorNudoTramoEInforme()
        Dim f As Form1 = Preset(1)
        lista.AddLast(-2)
        lista.AddLast(-1)
        Modelar(f)
        Responder(Sub() f.MenuItem20.PerformClick())
        Dim v As Form7 = Application.OpenForms.OfType(Of Form7)().Last()
        Assert.Equal("1       ", v.ListBox1.Items(0))
        v.Button3.PerformClick()
        Dim t8 As Form8 = Application.OpenForms.OfType(Of Form8)().Last()
        Assert.Equal(itg + 1, CType(t8.DataGrid1.DataSource, DataTable).Rows.Count)

        Responder(Sub() f.MenuItem21.PerformClick())
        v = Application.OpenForms.OfType(Of Form7)().Last()
        ' Node 2 is shared by the two pipes and counted once; with 11 points each, n = 21.
        Dim n As Integer = puntos(1) + puntos(2) - 1
        Assert.Equal(n, limx(ctramo + 1))
        ' The route is drawn from node 3 at x = 0 down to node 1, each point once.
        Dim ho As List(Of Double) = v.Chart1.Series(1).Points.y
        Assert.Equal(n, ho.Count)
        Assert.Equal(hn(3), ho.First(), 3)
        Assert.Equal(hn(1), ho.Last(), 3)
        Assert.Equal(longi(2), v.Chart1.Series(1).Points.x(puntos(2) - 1), 1)
        Assert.Equal(longi(1) + longi(2), v.Chart1.Series(1).Points.x.Last(), 1)
        v.Button3.PerformClick()
        Dim filas As DataRowCollection = CType(Application.OpenForms.OfType(Of Form8)().Last().DataGrid1.DataSource, DataTable).Rows
        Assert.Equal(n, filas.Count)
        ' The table rounds through Format "N", so the expected value is rounded the same way. Row
        ' 0 is pipe 2's last point, at node 3.
        Assert.Equal(CSng(Format(hn(3) - z(ijo(2) + puntos(2)), "N")), filas(0)("Hо (м)"))
        Assert.Equal(CSng(Format(hn(1) - z(ijo(1) + 1), "N")), filas(n - 1)("Hо (м)"))
        ' Pipe 1's first point after the shared node lies one of its own steps past pipe 2.
        Assert.Equal(CSng(Format(longi(2) + longi(1) / (puntos(1) - 1), "N")), filas(puntos(2))("Метраж"))
        Assert.Equal(CSng(Format(longi(1) + longi(2), "N")), filas(n - 1)("Метраж"))
        ' The copied table of one pipe is headed with that pipe.
        v.ListBox1.SelectedIndex = 1
        ' Setting SelectedIndex raises no Click, so OnClick is invoked directly; index 1 picks
        ' pipe 2.
        GetType(ListBox).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(v.ListBox1, {EventArgs.Empty})
        v.Button3.PerformClick()
        Responder(Sub() Application.OpenForms.OfType(Of Form8)().Last().Button1.PerformClick())
        Assert.StartsWith("Обвивни линии в участък 2 (между възли 2 и 3)", Clipboard.GetText())

        ' The report follows the reversed route from node 3, its chainage starting there.
        Responder(Sub() f.MenuItem28.PerformClick())
        Dim informe As String = Application.OpenForms.OfType(Of Form10)().Single().TextBox1.Text
        Assert.Contains("участъци от 2 до 1 (от възел 3 до възел 1)", informe)
        Assert.Contains(Environment.NewLine & "      0     0.00  " & Format(hn(3), "###0.00").PadLeft(7), informe)
        Assert.Contains(Format(longi(1) + longi(2), "######0").PadLeft(7) & "     0.00  " & Format(hn(1), "###0.00").PadLeft(7), informe)
        Assert.Contains("Обем на разк.", informe)
        Assert.Contains("РЕЗУЛТАТИ ЗА ВЪЗЛИТЕ", informe)
    End Sub

    <Fact>
    Public Sub CierreDaJoukowskyConReservorioFijo()
        Dim f As Form1 = Preset(3)
        Cierre(100)
        Modelar(f)
        ' Q in l/s becomes m³/s, over the pipe area of 0.5326 m diameter; with 280.26 l/s, v0 is
        ' about 1.26 m/s.
        Dim v0 As Single = qo(8) / 1000 / (Math.PI / 4 * 0.5326 ^ 2)
        ' Flat index mod 15 = 2 picks the valve column over the steps 0 to itg. The rise is
        ' compared with the Joukowsky a·v0/g, where a is the wave speed acor(8).
        Dim sobre As Single = grafico.Cast(Of Single)().Where(Function(x, i) i Mod 15 = 2).Take(itg + 1).Max() - hn(9)
        Assert.InRange(sobre / (acor(8) * v0 / 9.81), 0.9, 1.1)
        For s As Integer = 0 To itg
            Assert.Equal(100.0F, grafico(s, 1))
        Next
        Assert.Equal(0, qnt(itg, 2), 4)
    End Sub

    <Fact>
    Public Sub CavidadTrasElCierre()
        Dim f As Form1 = Preset(12)
        ' With a level of only 20, the surge's low wave falls to vacuum, so some cavity volume
        ' must be recorded and no point's minimum head may go below z + vacio.
        Cierre(20)
        Modelar(f)
        Assert.True(vmaxn.Max() > 0 Or vmax.Max() > 0)
        For i As Integer = 1 To ijo(ctramo + 1)
            Assert.True(hmin(i) >= z(i) + vacio - 0.01)
        Next
    End Sub

    <Fact>
    Public Sub OrificioSeQuedaYRegulacionLimitaElDebito()
        Dim f As Form1 = Preset(2)
        Dim j As Integer
        tnudo(1) = 7
        ee(ijoe(1) + 1) = 100
        Dim f9 As New Form9
        f9.CambiarTipoDeNodo(9, 0, 8)
        tnudo(9) = 8
        nimpi(2) = 9
        Modelar(f)
        ' The orifice keeps the steady flow and head at the end of the run.
        Assert.Equal(0.28026, qnt(itg, 2), 4)
        Assert.Equal(hn(9), grafico(itg, 2), 2)

        tnudo(9) = 35
        j = ijoe(9)
        ee(j + 5) = 50
        ee(j + 6) = 200
        Modelar(f)
        ' Type 35 with slots 5 and 6 brings the final flow down to 0.2 and the head above hn(9);
        ' this run reuses the same Form1 without calling Principal.
        Assert.Equal(0.2, qnt(itg, 2), 4)
        Assert.True(grafico(itg, 2) > hn(9))
    End Sub

    <Fact>
    Public Sub TipoSinModeloSeRechaza()
        Dim f As Form1 = Preset(1)
        ' t is set beforehand, so the 0 afterwards shows that rejecting type 36 resets it.
        t = 1
        tnudo(5) = 36
        Dim textos As List(Of String) = Modelar(f)
        Assert.Contains("още не се моделира", textos.Last())
        Assert.Equal(0.0F, t)
    End Sub

End Class
