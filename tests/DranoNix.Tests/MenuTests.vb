''' <summary>
''' Each test drives one of Form1's menu items and checks what it opens or writes into the shared
''' module variables (proy1, formula, tnudo, TTRAMO). Principal starts each test with module state
''' put back and the preset network loaded. Responder answers the ShowMsg dialogs a click opens and
''' returns their texts, so a test can count them and read them. Dispose closes every form
''' afterwards, so no window is left over for the next test.
''' </summary>
Public Class MenuTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Cerrar()
    End Sub

    <Fact>
    Public Sub ArchivoMuestraElAvisoDeDemo()
        Dim f As Form1 = Principal()
        ' Each of these four items must show exactly one message, the demo notice; a second dialog
        ' or none fails the count.
        For Each m As MenuItem In {f.MenuItem2, f.MenuItem3, f.MenuItem4, f.MenuItem5}
            Dim textos As List(Of String) = Responder(Sub() m.PerformClick())
            Assert.Equal(1, textos.Count)
            Assert.Contains("демонстративна версия", textos(0))
        Next
    End Sub

    ''' <summary>
    ''' Изход ends the process, so it runs in a child process of this assembly (see Programa); the
    ''' test runner may shadow-copy the assembly, so its CodeBase names the build folder.
    ''' </summary>
    <Fact>
    Public Sub IzhodTerminaElPrograma()
        ' The assembly runs under mono with the argument "salir", its path quoted in case it has
        ' spaces; with UseShellExecute False, mono is started directly.
        Dim p As Process = Process.Start(New ProcessStartInfo("mono", """" & New Uri(GetType(MenuTests).Assembly.CodeBase).LocalPath & """ salir") With {.UseShellExecute = False})
        ' The 60 s wait keeps a child that never exits from hanging the run; it fails the test
        ' instead, and a clean exit must give code 0.
        Assert.True(p.WaitForExit(60000))
        Assert.Equal(0, p.ExitCode)
    End Sub

    <Fact>
    Public Sub UpatvaniaMuestranLaInformacion()
        Dim f As Form1 = Principal()
        ' Single fails if the item shows no message or more than one.
        Assert.Contains("Последователност за извършване на моделирането", Responder(Sub() f.MenuItem19.PerformClick()).Single())
        Assert.Contains("Интерактивно Mоделиране на Хидравличен УдАр", Responder(Sub() f.MenuItem26.PerformClick()).Single())
    End Sub

    <Fact>
    Public Sub DatosGeneralesSeEscribenSoloConOK()
        Dim f As Form1 = Principal()
        ' A known value first, so that the check after Button2 shows the typed "Б" was dropped.
        proy1 = "А"
        f.MenuItem25.PerformClick()
        ' The label counts the preset network: 9 nodes and 8 sections.
        Assert.Equal("Брой възли: 9  Брой участъци: 8", Global.DranoNix.My.MyProject.Forms.Form12.Label7.Text)
        Global.DranoNix.My.MyProject.Forms.Form12.TextBox1.Text = "Б"
        Global.DranoNix.My.MyProject.Forms.Form12.Button2.PerformClick()
        Assert.Equal("А", proy1)
        f.MenuItem25.PerformClick()
        Global.DranoNix.My.MyProject.Forms.Form12.TextBox1.Text = "Иванов"
        Global.DranoNix.My.MyProject.Forms.Form12.TextBox4.Text = "2026"
        ' Button1 writes the fields; generali then builds the report in Form10, where the designer
        ' and the date must appear.
        Global.DranoNix.My.MyProject.Forms.Form12.Button1.PerformClick()
        f.generali()
        Assert.Contains("ПРОЕКТАНТ:     Иванов", Global.DranoNix.My.MyProject.Forms.Form10.TextBox1.Text)
        Assert.Contains("ДАТА:          2026", Global.DranoNix.My.MyProject.Forms.Form10.TextBox1.Text)
    End Sub

    <Fact>
    Public Sub DatosDeNodosAbrenForm14DesdeLaCeldaBoton()
        Dim f As Form1 = Principal()
        f.MenuItem8.PerformClick()
        ' Single also proves that the menu item opens one Form9 and no more.
        Dim v As Form9 = Application.OpenForms.OfType(Of Form9)().Single()
        Assert.Equal(9, v.DataGridView1.Rows.Count)
        ' Type 9 typed into node 1's type cell takes effect when the current cell moves.
        v.DataGridView1.CurrentCell = v.DataGridView1.Rows(0).Cells(2)
        v.DataGridView1.CurrentCell.Value = 9
        v.DataGridView1.CurrentCell = v.DataGridView1.Rows(1).Cells(1)
        Assert.Equal(9, tnudo(1))
        ' Back on node 1's row, so that DataGridView2 shows that node's details; a click on its
        ' row 2 must open Form14.
        v.DataGridView1.CurrentCell = v.DataGridView1.Rows(0).Cells(1)
        Clic(v.DataGridView2, 2)
        Assert.True(Global.DranoNix.My.MyProject.Forms.Form14.Visible)
    End Sub

    <Fact>
    Public Sub DatosDeTramosRechazanLosCambios()
        Dim f As Form1 = Principal()
        f.MenuItem9.PerformClick()
        Dim v As Form11 = Application.OpenForms.OfType(Of Form11)().Single()
        ' Unchanged data, so OK shows no message at all.
        Assert.Empty(Responder(Sub() v.Button1.PerformClick()))
        f.MenuItem9.PerformClick()
        v = Application.OpenForms.OfType(Of Form11)().Single()
        ' The radio button changes formula at once, and OK then reports that the change leaves the
        ' pipe data alone and sets formula to "M".
        v.RadioButton3.PerformClick()
        Assert.Equal("H", formula)
        Assert.Contains("не включва промяна на входните данни за тръбите", Responder(Sub() v.Button1.PerformClick()).Single())
        Assert.Equal("M", formula)
    End Sub

    ' The form shows the formula in use, and Cancel drops the one chosen.
    <Fact>
    Public Sub DatosDeTramosCancelarDejaLaFormula()
        Dim f As Form1 = Principal()
        ' Set before opening: the form reads it on load, checking RadioButton3 and heading column
        ' 2 with "C".
        formula = "H"
        f.MenuItem9.PerformClick()
        Dim v As Form11 = Application.OpenForms.OfType(Of Form11)().Single()
        Assert.True(v.RadioButton3.Checked)
        Assert.Equal("C", v.DataGridView2.Columns(2).HeaderText)
        v.RadioButton2.PerformClick()
        v.Button2.PerformClick()
        Assert.Equal("H", formula)
    End Sub

    ' A type typed into the pipe grid is only shown, and an emptied type cell is passed over.
    <Fact>
    Public Sub DatosDeTramosNoGuardanElTipoEscrito()
        Dim f As Form1 = Principal()
        f.MenuItem9.PerformClick()
        Dim v As Form11 = Application.OpenForms.OfType(Of Form11)().Single()
        ' Row 1 is section 2; row 2 gets an empty (DBNull) type, which leaving the row must pass
        ' over without error.
        v.DataGridView1.Rows(1).Cells(4).Value = 3
        v.DataGridView1.Rows(2).Cells(4).Value = DBNull.Value
        v.DataGridView1.CurrentCell = v.DataGridView1.Rows(1).Cells(1)
        Assert.Equal(desct(3), v.DataGridView1.Rows(1).Cells(5).Value)
        v.DataGridView1.CurrentCell = v.DataGridView1.Rows(2).Cells(1)
        ' Cancel, so TTRAMO(2) keeps 0 even though desct(3) was shown for the typed 3.
        v.Button2.PerformClick()
        Assert.Equal(0, TTRAMO(2))
    End Sub

End Class
