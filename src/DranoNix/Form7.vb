''' <summary>
''' Shows the results of a transient hydraulic calculation as charts, either head against time at a
''' node or head lines along a pipe or along the route held in lista. Module-level state drives the
''' form. caso picks the view and whether the form opens running or paused, detenido is the pause
''' flag, terminar marks the end of the run, and nodoF4 and tramoF3 remember the chosen node or
''' pipe. Load fills the list and draws the first chart. List clicks then redraw through GraficarHt
''' or GraficarLP, and Button1, list clicks and closing all write detenido. The table and copy
''' buttons act only while detenido is True.
''' </summary>
Friend Class Form7

    ''' <summary>
    ''' Head per node, resized to cnudo + 1 and refilled by CalcularHo on every GraficarLP call; it
    ''' gives the straight line drawn between a pipe's end-node heads.
    ''' </summary>
    Dim ho(2) As Single

    Private Sub Form7_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer

        ' Cases 1 and 4 plot head against time at a node, and 2 and 3 plot lines along a pipe or
        ' route; cases 3 and 4 open with the calculation running, 1 and 2 paused.
        Select Case caso
            Case 1, 4
                'Muestra una lista con todos los nodos con impulsores
                For i = 1 To 14
                    ' Only nonzero entries of nimpi are listed, so a list position, later stored
                    ' in nodoF4, counts listed nodes rather than slots of nimpi.
                    If nimpi(i) <> 0 Then
                        ListBox1.Items.Add(nudo(nimpi(i)))
                    End If
                Next i
                ' Selecting index 0 needs at least one nonzero entry in nimpi; on an empty list
                ' this assignment throws.
                ListBox1.SelectedIndex = 0
                nodoF4 = 1  'Inicializa la variable
                GraficarHt()    'Grafica los resultados iniciales
                Me.Text = "Развитие на налягането"
            Case 2, 3
                'Muestra una lista con todos los tramos
                For i = 1 To ctramo
                    ListBox1.Items.Add(tramo(i))
                Next i
                ' With more than one pipe an extra last entry stands for the whole route; its
                ' index ctramo maps to tramoF3 = ctramo + 1, which GraficarLP treats as the route
                ' because it exceeds ctramo.
                If ctramo > 1 Then ListBox1.Items.Add("Траектория")
                ' A tramoF3 of zero means nothing has been chosen yet; a nonzero value kept from
                ' an earlier opening is plotted again without selecting its list item.
                If tramoF3 = 0 Then
                    If ctramo = 1 Then
                        tramoF3 = 1
                        ListBox1.SelectedIndex = 0
                    Else
                        tramoF3 = ctramo + 1
                        ListBox1.SelectedIndex = ctramo
                    End If
                End If
                GraficarLP(tramoF3)   'Grafica los resultados iniciales
                Me.Text = "Напорна линия и обвивни линии"
        End Select

        ' Running cases disable the table and copy buttons, since both act only while detenido is
        ' True.
        If caso = 3 Or caso = 4 Then
            detenido = False  'Pone el cálculo en marcha
            Button1.Text = "Спиране"
            Button1.Refresh()
            Button1.Enabled = True
            Button3.Enabled = False
            Button4.Enabled = False
        Else
            detenido = True   'Detiene el cálculo
            Button1.Text = "Продължаване"
            Button1.Refresh()
            Button1.Enabled = False
            Button3.Enabled = True
            Button4.Enabled = True
        End If

        ' A stored speed of zero is shown as 100; assigning a different Value raises ValueChanged,
        ' which writes it back into Rapidez before the label is set.
        If Rapidez = 0 Then
            TrackBar1.Value = 100
        Else
            TrackBar1.Value = Rapidez
        End If
        ' Once terminar is set the speed slider is locked.
        If terminar Then
            TrackBar1.Enabled = False
        Else
            TrackBar1.Enabled = True
        End If
        Label15.Text = Str(Rapidez) + "%"

        ' The list stays locked while the calculation runs; pausing with Button1 unlocks it.
        If detenido = False Then ListBox1.Enabled = False
    End Sub

    Private Sub ListBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.Click
        ' Ignored while running; after the new choice is plotted, cases 3 and 4 restart the
        ' calculation and lock the list again, while cases 1 and 2 stay paused.
        If detenido Then
            Select Case caso
                Case 1, 4
                    'Muestra otro nodo
                    nodoF4 = ListBox1.SelectedIndex + 1
                    GraficarHt()    'Grafica los resultados
                Case 2, 3
                    'Muestra otro tramo
                    tramoF3 = ListBox1.SelectedIndex + 1
                    GraficarLP(tramoF3)
            End Select
            If caso = 3 Or caso = 4 Then
                detenido = False  'Pone el cálculo en marcha
                Button1.Text = "Спиране"
                Button1.Refresh()
                Button1.Enabled = True
                Button3.Enabled = False
                Button4.Enabled = False
                ListBox1.Enabled = False
            Else
                detenido = True   'Detiene el cálculo
                Button1.Text = "Продължаване"
                Button1.Refresh()
                Button1.Enabled = False
                Button3.Enabled = True
                Button4.Enabled = True
            End If
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Button1 toggles between running and paused; its caption names the action the next click
        ' will take.
        If detenido Then  'Pone el cálculo en marcha
            detenido = False
            Button1.Text = "Спиране"
            Button1.Refresh()
            Button3.Enabled = False
            Button3.Refresh()
            Button4.Enabled = False
            Button4.Refresh()
            ListBox1.Enabled = False
        Else  'Detiene el cálculo
            Button1.Text = "Продължаване"
            Button1.Refresh()
            detenido = True
            Button3.Enabled = True
            Button3.Refresh()
            Button4.Enabled = True
            Button4.Refresh()
            ListBox1.Enabled = True
            'Esperar que el cálculo se detenga
            Do
                ' While paused this handler stays on the stack pumping messages, and returns only
                ' once detenido is set False again (a second Button1 click, a list click in cases
                ' 3 or 4, or closing the form) or terminar becomes True.
                Application.DoEvents()
            Loop Until (detenido = False) Or terminar
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        'Muestra una tabla con los valores de carga hidráulica y caudal
        If detenido Then
            ' Form8 is shown before its table is filled; MostrarTablaValores gets a list position
            ' for cases 1 and 4 and the pipe or route number tramoF3 otherwise.
            Dim frm As New Form8
            frm.Show()
            Select Case caso
                Case 1, 4  'Muestra el nudo seleccionado
                    ' A position of zero is raised to 1, the first listed node.
                    If nodoF4 = 0 Then nodoF4 = 1
                    frm.MostrarTablaValores(nodoF4)
                Case 2  'Muestra el tramo seleccionado
                    frm.MostrarTablaValores(tramoF3)
                Case 3  'Muestra el tramo seleccionado
                    frm.MostrarTablaValores(tramoF3)
                Case 5
                    frm.MostrarTablaValores(tramoF3)
            End Select
        End If
    End Sub

    Private Sub Form7_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Closing always clears detenido, whatever the buttons showed.
        detenido = False  'Pone en marcha el cálculo
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        'Copia la gráfica al Clipboard
        If detenido Then
            ' The chart is painted onto a bitmap of its own size over a white background, so the
            ' clipboard image does not depend on what is on screen.
            Dim img As New Bitmap(Chart1.Width, Chart1.Height)
            Dim g As Graphics = Graphics.FromImage(img)
            g.Clear(Color.White)
            Chart1.Printing.PrintPaint(g, New Rectangle(Point.Empty, Chart1.Size))
            g.Dispose()
            Clipboard.SetImage(img)
            ShowMsg("Таблицата се откопира в Клипборда." + Chr(13) + Chr(10) + _
            "Можете да я въведете в някой документ.", ShowMsgImage.Info, "Копиране")
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        F3activo = False  'Apaga la marca
        F4activo = False  'Apaga la marca
        Me.Close()
    End Sub

    Private Sub TrackBar1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar1.ValueChanged
        ' Keeps Rapidez in step with the slider; Str puts a leading space before positive numbers.
        Rapidez = TrackBar1.Value
        Label15.Text = Str(Rapidez) + "%"
    End Sub
    ''' <summary>
    ''' Builds parallel arrays over the points of one pipe (tra up to ctramo) or of the route (tra
    ''' above ctramo): distance in PEnergL, pipe elevation z in PPiezoL, the line between end-node
    ''' heads in Piso, and h, hmin and hmax from Module1, then redraws Chart1 from them.
    ''' </summary>
    Public Sub GraficarLP(ByVal tra As Integer)
        Dim h(), hmin(), hmax() As Double
        Dim PEnergL(), PPiezoL(), Piso() As Double
        Dim cuenta1 As Short
        Dim intervx1 As Single
        Dim ddx As Single
        Dim nnodo1, nnodo2, ktram As Integer
        Dim cnot As Short
        Dim ile As Short, i As Integer
        Dim posx As Single
        Dim pmin As Single
        ReDim PPiezoL(2), PEnergL(2), h(2), hmin(2), hmax(2), Piso(2)

        ' pmin ends as the lowest elevation plotted and the Y axis starts 10 m below it; the start
        ' value only works while elevations stay under 8000.
        pmin = 8000  'Valor inicial (mayor que el máximo esperado)
        'Recalcular ho
        ReDim ho(cnudo)
        CalcularHo(cnudo, ctramo, ho)

        If tra > ctramo Then
            'Se trata de la trayectoria
            cnot = limx(ctramo + 1)
            ReDim PEnergL(cnot - 1), PPiezoL(cnot - 1), h(cnot - 1), hmin(cnot - 1), hmax(cnot - 1), Piso(cnot - 1)
            posx = 0
            ile = 0
            ' Each entry of lista is a pipe number, positive when walked from its node 1 to its
            ' node 2 and negative when walked backwards; ijo gives the offset so that point j of
            ' the pipe sits at index i + j in z, h, hmin and hmax.
            For Each ktram In lista
                nnodo1 = nudos(Math.Abs(ktram), 1)
                nnodo2 = nudos(Math.Abs(ktram), 2)
                i = ijo(Math.Abs(ktram))
                'Calcular h y hIni
                If puntos(Math.Abs(ktram)) > 1 Then
                    ' intervx1 is the spacing between points and ddx the head drop per spacing;
                    ' for example, 5 points over 100 m give 25 m, and end heads 50 and 42 give 2
                    ' per step.
                    intervx1 = longi(Math.Abs(ktram)) / (puntos(Math.Abs(ktram)) - 1)
                    ddx = (ho(nnodo1) - ho(nnodo2)) / (puntos(Math.Abs(ktram)) - 1)
                Else
                    intervx1 = 0
                    ddx = 0
                End If
                ' The route's first entry also draws its starting point, at x = 0. Every later point lies
                ' one subsection of its own pipe further on.
                If ktram > 0 Then
                    ' Later pipes start at point 2 because point 1 is the node already written as
                    ' the previous pipe's last point; a 5-point, 100 m pipe followed by a 3-point,
                    ' 40 m pipe gives x = 0, 25, 50, 75, 100, 120, 140.
                    For cuenta1 = IIf(ktram = lista.First.Value, 1, 2) To puntos(ktram)
                        If ile > 0 Then posx = posx + intervx1
                        PEnergL(ile) = posx
                        PPiezoL(ile) = z(i + cuenta1)
                        If PPiezoL(ile) < pmin Then pmin = PPiezoL(ile)
                        h(ile) = Module1.h(i + cuenta1)
                        hmin(ile) = Module1.hmin(i + cuenta1)
                        hmax(ile) = Module1.hmax(i + cuenta1)
                        ' Piso falls linearly from ho(nnodo1) at point 1 to ho(nnodo2) at the last
                        ' point.
                        Piso(ile) = ho(nnodo1) - ddx * (cuenta1 - 1)
                        ile = ile + 1
                    Next cuenta1
                Else
                    ' Walked backwards, points run from the last down to 1, skipping the last for
                    ' every entry but the first; cuenta1 - 1 still counts from node 1, so Piso
                    ' climbs from ho(nnodo2) to ho(nnodo1), e.g. 42, 44, up to 50.
                    For cuenta1 = puntos(Math.Abs(ktram)) - IIf(ktram = lista.First.Value, 0, 1) To 1 Step -1
                        If ile > 0 Then posx = posx + intervx1
                        PEnergL(ile) = posx
                        PPiezoL(ile) = z(i + cuenta1)
                        If PPiezoL(ile) < pmin Then pmin = PPiezoL(ile)
                        h(ile) = Module1.h(i + cuenta1)
                        hmin(ile) = Module1.hmin(i + cuenta1)
                        hmax(ile) = Module1.hmax(i + cuenta1)
                        Piso(ile) = ho(nnodo1) - ddx * (cuenta1 - 1)
                        ile = ile + 1
                    Next cuenta1
                End If
            Next ktram
        Else
            'Se trata de un tramo dado
            cnot = limx(tra)
            nnodo1 = nudos(tra, 1)
            nnodo2 = nudos(tra, 2)
            ReDim PEnergL(cnot - 1), PPiezoL(cnot - 1), h(cnot - 1), hmin(cnot - 1), hmax(cnot - 1), Piso(cnot - 1)
            intervx1 = longi(tra) / (puntos(tra) - 1)
            i = ijo(tra)
            ddx = (ho(nnodo1) - ho(nnodo2)) / (puntos(tra) - 1)
            ' Array index cuenta1 starts at 0 while the data index starts at i + 1, and x is
            ' simply cuenta1 times the spacing.
            For cuenta1 = 0 To puntos(tra) - 1
                PEnergL(cuenta1) = cuenta1 * intervx1
                PPiezoL(cuenta1) = z(i + cuenta1 + 1)
                If PPiezoL(cuenta1) < pmin Then pmin = PPiezoL(cuenta1)
                h(cuenta1) = Module1.h(i + cuenta1 + 1)
                hmin(cuenta1) = Module1.hmin(i + cuenta1 + 1)
                hmax(cuenta1) = Module1.hmax(i + cuenta1 + 1)
                Piso(cuenta1) = ho(nnodo1) - ddx * cuenta1
            Next cuenta1
        End If
        With Chart1
            .Series.Clear()
            Chart1.ChartAreas(0).AxisY.Minimum = pmin - 10
            Chart1.ChartAreas(0).AxisX.Title = "x(м)"
            Chart1.ChartAreas(0).AxisY.Title = "Кота (м)"
            .Legends.Clear()
            Dim leyenda As New DataVisualization.Charting.Legend("Легенда")
            leyenda.Docking = DataVisualization.Charting.Docking.Right
            .Legends.Add(leyenda)
            ' Series are reached by index, so series 0 is the pipe profile and series 1 the head
            ' line between end nodes; both are drawn in every case.
            .Series.Add("0")
            With .Series(0)
                .BorderWidth = 3
                .Color = Color.Black
                .ChartType = DataVisualization.Charting.SeriesChartType.Line
                .Points.Clear()
                .Points.DataBindXY(PEnergL, PPiezoL)
                .Legend = "Легенда"
                .Name = "Тръбопровод"
                .IsVisibleInLegend = True
            End With
            .Series.Add("1")
            With .Series(1)
                .BorderWidth = 1
                .Color = Color.Green
                .ChartType = DataVisualization.Charting.SeriesChartType.Line
                .Points.Clear()
                .Points.DataBindXY(PEnergL, Piso)
                .Legend = "Легенда"
                .Name = "Ho"
                .IsVisibleInLegend = True
            End With
            ' While the calculation is still going, the title carries the current time t and the
            ' instantaneous head h is added as series 4; after terminar only the envelopes hmin
            ' and hmax join the profile.
            If terminar = False Then
                If tra > ctramo Then
                    'Se trata de la trayectoria
                    If lista(0) > 0 Then
                        nnodo1 = nudos(lista(0), 1)
                    Else
                        nnodo1 = nudos(Math.Abs(lista(0)), 2)
                    End If
                    If lista(lista.Count - 1) > 0 Then
                        nnodo2 = nudos(lista(lista.Count - 1), 2)
                    Else
                        nnodo2 = nudos(Math.Abs(lista(lista.Count - 1)), 1)
                    End If
                    ' Titles(0) must already exist on the chart; only its text is replaced.
                    .Titles(0).Text = "Напорни линии по траектория между възли " & Trim(nudo(nnodo1)) & _
                    " и " & Trim(nudo(nnodo2)) & " в t = " & Str(t) & " с"
                Else
                    .Titles(0).Text = "Напорни линии в участък " & Trim(tramo(tra)) & _
                     " (между възли " & Trim(nudo(nudos(tra, 1))) & " и " & _
                     Trim(nudo(nudos(tra, 2))) & ") в t = " & Str(t) & " с"
                End If
                .Series.Add("2")
                With .Series(2)
                    .BorderWidth = 1
                    .Color = Color.Red
                    .ChartType = DataVisualization.Charting.SeriesChartType.Line
                    .Points.Clear()
                    .Points.DataBindXY(PEnergL, hmin)
                    .Legend = "Легенда"
                    .Name = "Hмин"
                    .IsVisibleInLegend = True
                End With
                .Series.Add("3")
                With .Series(3)
                    .BorderWidth = 1
                    .Color = Color.Purple
                    .ChartType = DataVisualization.Charting.SeriesChartType.Line
                    .Points.Clear()
                    .Points.DataBindXY(PEnergL, hmax)
                    .Legend = "Легенда"
                    .Name = "Hмакс"
                    .IsVisibleInLegend = True
                End With
                .Series.Add("4")
                With .Series(4)
                    .BorderWidth = 1
                    .Color = Color.Blue
                    .ChartType = DataVisualization.Charting.SeriesChartType.Line
                    .Points.Clear()
                    .Points.DataBindXY(PEnergL, h)
                    .Legend = "Легенда"
                    .Name = "H момент."
                    .IsVisibleInLegend = True
                End With
            Else
                If tra > ctramo Then
                    'Despliega la trayectoria
                    If lista(0) > 0 Then
                        nnodo1 = nudos(lista(0), 1)
                    Else
                        nnodo1 = nudos(Math.Abs(lista(0)), 2)
                    End If
                    If lista(lista.Count - 1) > 0 Then
                        nnodo2 = nudos(lista(lista.Count - 1), 2)
                    Else
                        nnodo2 = nudos(Math.Abs(lista(lista.Count - 1)), 1)
                    End If
                    ' Same end-node choice as above, but the title carries no time once the run is
                    ' over.
                    .Titles(0).Text = "Обвивни линии по траектория между възли " & Trim(nudo(nnodo1)) & _
                     " и " & Trim(nudo(nnodo2))
                Else
                    .Titles(0).Text = "Обвивни линии в участък " & Trim(tramo(tra)) & _
                     " (между възли " & Trim(nudo(nudos(tra, 1))) & " и " & _
                     Trim(nudo(nudos(tra, 2))) & ")"
                End If
                .Series.Add("2")
                With .Series(2)
                    .BorderWidth = 1
                    .Color = Color.Red
                    .ChartType = DataVisualization.Charting.SeriesChartType.Line
                    .Points.Clear()
                    .Points.DataBindXY(PEnergL, hmin)
                    .Legend = "Легенда"
                    .Name = "Hмин"
                    .IsVisibleInLegend = True
                End With
                .Series.Add("3")
                With .Series(3)
                    .BorderWidth = 1
                    .Color = Color.Purple
                    .ChartType = DataVisualization.Charting.SeriesChartType.Line
                    .Points.Clear()
                    .Points.DataBindXY(PEnergL, hmax)
                    .Legend = "Легенда"
                    .Name = "Hмакс"
                    .IsVisibleInLegend = True
                End With
            End If
        End With
    End Sub
    Public Sub GraficarHt()
        Dim i As Short
        Dim itg3 As Short
        Dim ht(), t1() As Double

        ' i and itg3 are Short, so capping at 32766 keeps the loop counter from overflowing when
        ' it steps past the last index; longer runs show only the first 32767 samples.
        If itg < 32766 Then
            'Hace la tabla más corta
            itg3 = itg
        Else
            itg3 = 32766
        End If
        ReDim t1(itg3), ht(itg3)
        For i = 0 To itg3
            ' Sample i lies at time i * iinter; for example, iinter 0.01 puts sample 250 at 2.5 s.
            ' grafico is read in the column for list position nodoF4.
            t1(i) = i * iinter
            ht(i) = grafico(i, nodoF4)
        Next i
        With Chart1
            ' nimpi turns the list position back into a node number for the title.
            .Titles(0).Text = "Развитие на налягането във възел " & Trim(nudo(nimpi(nodoF4)))
            .ChartAreas(0).AxisX.Title = "Време (с)"
            .ChartAreas(0).AxisY.Title = "H (м)"
            .Legends.Clear()
            ' Clearing legends and series removes everything GraficarLP may have drawn on the same
            ' chart before the single time series is bound.
            .Series.Clear()
            .Series.Add("0")
            Chart1.ChartAreas(0).AxisX.LabelStyle.Format = "0.00"
            Chart1.ChartAreas(0).AxisY.LabelStyle.Format = "0.00"
            With .Series(0)
                .BorderWidth = 1
                .Color = Color.Blue
                .ChartType = DataVisualization.Charting.SeriesChartType.Line
                .Points.Clear()
                .Points.DataBindXY(t1, ht)
            End With
        End With
    End Sub
End Class
