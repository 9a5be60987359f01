''' <summary>
''' Displays computed results for the network's special nodes. On load it lists every node whose
''' tnudo code is in a fixed set, sets up a two-column read-only grid, and shows the first such
''' node. Clicking a list entry maps its position back to a node number through NodoEspecial and
''' calls ResultadosPorTipoDeNodo, which clears the grid and adds rows computed from that node's
''' entries in arrays declared outside the class. The list filter and NodoEspecial use the same type
''' codes, so list position k matches the (k+1)-th special node, and the two code lists must be
''' changed together.
''' </summary>
Public Class Form13

    ''' <summary>
    ''' Clicking anywhere on the form's own surface closes it, just as Button2 does.
    ''' </summary>
    Private Sub Form13_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        Me.Close()
    End Sub

    Private Sub Form13_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ii As Integer

        ' Nodes are added in ascending node order, which is the same order NodoEspecial counts in;
        ' this keeps list positions and node numbers aligned.
        For ii = 1 To cnudo
            Select Case tnudo(ii)
                ' This code set must stay identical to the one in NodoEspecial, or clicks would
                ' show results for the wrong node.
                Case 8, 9, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 32, 35, 36, 37
                    ListBox1.Items.Add(nudo(ii))
            End Select

        Next
        ' With no special nodes the list stays empty and nothing is selected.
        If ListBox1.Items.Count > 0 Then ListBox1.SelectedIndex = 0
        ' The grid has two columns, one for the row label and one for the formatted value with its
        ' unit.
        DataGridView2.ColumnCount = 2

        DataGridView2.Columns(0).Name = "Резултат"
        DataGridView2.Columns(1).Name = "Стойност"

        DataGridView2.Columns("Резултат").ReadOnly = True
        DataGridView2.Columns("Стойност").ReadOnly = True
        DataGridView2.AutoResizeColumns()
        DataGridView2.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        DataGridView2.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
        DataGridView2.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView2.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight

        ' Sorting is disabled so rows stay in the order ResultadosPorTipoDeNodo adds them.
        DataGridView2.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView2.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
        ' The first special node is shown on open, matching the list's initial selection at index
        ' 0.
        ResultadosPorTipoDeNodo(NodoEspecial(1))
    End Sub

    Private Sub ListBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.Click
        ' SelectedIndex is zero-based while NodoEspecial counts from 1, hence the +1.
        ResultadosPorTipoDeNodo(NodoEspecial(ListBox1.SelectedIndex + 1))
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Fills the grid for node ii according to its tnudo code. Each branch reads fixed offsets from
    ''' the node's block in ee, so changing a layout means changing the offsets here too. Locals
    ''' start at zero, so any value left unset by a skipped guard is shown as 0.
    ''' </summary>
    Public Sub ResultadosPorTipoDeNodo(ByVal ii As Integer)

        Dim hn As Single, pefecto As Single, pw As Single, pmotor As Single '(2to 8, 11 to 24, 25, 26)
        Dim qbomba As Single, qnudo As Single, hh As Single
        Dim qd As Single, hd As Single, hs As Single, hi As Single
        Dim j As Integer, jt As Integer, ijt As Integer, i As Integer, a As Integer
        Dim m1 As Short
        Dim po(0 To 10), qo(0 To 10), pc(0 To 5) As Single
        ' a is the node's base offset into ee, and every field below is read as ee(a + k).
        a = ijoe(ii)
        ' Each call replaces the previous node's rows rather than appending to them.
        DataGridView2.Rows.Clear()
        Select Case tnudo(ii)
            Case 8, 9, 11, 12
                'Válvula reductora de presión en el nudo XX
                'Estación de bombeo en el nudo XX
                DataGridView2.Rows.Add("Q nominal", Format(ee(a + 6), "#####0.00") & "  л/с")
                ' rhs is negated and multiplied by 1000 to fill the л/с column; the pressure rows
                ' show h1 minus zn.
                DataGridView2.Rows.Add("Получен дебит", Format(-rhs(ii) * 1000.0!, "#####0.00") & "  л/с")
                DataGridView2.Rows.Add("Номинално налягане", Format(ee(a + 5), "###0.00") & " м")
                DataGridView2.Rows.Add("Получено налягане", Format(h1(ii) - zn(ii), "###0.00") & " м")
                DataGridView2.Rows.Add("Dif. de presion", Format(h1(ii) - zn(ii) - ee(a + 5), "###0.00") & " м")
            Case 13 To 24
                'Estación de bombeo en el nudo XX con datos independientes en sus bombas
                qnudo = rhs(ii)
                If ee(a + 1) <> 0.0! Then
                    qbomba = qnudo / ee(a + 1)
                Else
                    qbomba = 0.0
                End If
                If ee(a + 36) <> 0.0! Then
                    ' Uses the same quadratic-plus-loss head formula as the type 32 branch, and is
                    ' guarded so ee(a + 36) = 0 gives hn = 0 instead of dividing by zero.
                    hn = ee(a + 48) * qnudo ^ 2 + ee(a + 49) * qnudo + ee(a + 50) + ee(a + 35) * (1000 * qnudo / ee(a + 36)) ^ 2
                Else
                    hn = 0.0
                End If

                'Datos de las curvas de rendimiento
                m1 = ee(a + 4)
                ' m1 points are copied into slots 1..m1 of po and qo, so m1 must not exceed 10. X
                ' values come from ee(a+5..) divided by 1000 and Y values from ee(a+25..).
                For i = 5 To m1 + 4
                    po(i - 4) = ee(a + i) / 1000.0
                    qo(i - 4) = ee(a + i + 20)
                Next
                ' With m1 = 0 AJUSTE is skipped and pc keeps its zeros, so pefecto, hs, pw and
                ' pmotor all come out 0. Otherwise pc(1)..pc(5) are evaluated as a fourth-degree
                ' polynomial in qbomba.
                If m1 <> 0 Then AJUSTE(m1, po, qo, pc)
                pefecto = pc(5) * qbomba ^ 4 + pc(4) * qbomba ^ 3 + _
                pc(3) * qbomba ^ 2 + pc(2) * qbomba + pc(1)

                'Datos de las curvas de altura de aspiración (NPSH), es decir, qo=hs
                For i = 5 To m1 + 4
                    po(i - 4) = ee(a + i) / 1000.0
                    ' Same X values, but the Y values come from ee(a+51..), and the fit reuses po,
                    ' qo and pc, overwriting the efficiency coefficients.
                    qo(i - 4) = ee(a + i + 46)
                Next
                If m1 <> 0 Then AJUSTE(m1, po, qo, pc)
                hs = pc(5) * qbomba ^ 4 + pc(4) * qbomba ^ 3 + pc(3) * qbomba ^ 2 + pc(2) * qbomba + pc(1)

                'Potencia
                If pefecto <> 0.0! Then pw = 1000 * qbomba * hn / (1.02 * pefecto)
                ' The first matching Case wins, so a boundary value such as pw = 1 or 2 takes the
                ' lower band. The factor on pw falls linearly and continuously: 2 at 1, 1.5 at 2,
                ' 1.25 at 5, 1.15 at 10, 1.1 at 50 and 1.05 at 100. For pw ≈ 9.80, (1.25 +
                ' 0.1*(5-9.80)/5)*9.80 ≈ 11.31. A negative pw falls to Case Else.
                Select Case pw
                    Case 0 To 1
                        pmotor = 2 * pw
                    Case 1 To 2
                        pmotor = (2 + 0.5 * (1 - pw) / (2 - 1)) * pw
                    Case 2 To 5
                        pmotor = (1.5 + 0.25 * (2 - pw) / (5 - 2)) * pw
                    Case 5 To 10
                        pmotor = (1.25 + 0.1 * (5 - pw) / (10 - 5)) * pw
                    Case 10 To 50
                        pmotor = (1.15 + 0.05 * (10 - pw) / (50 - 10)) * pw
                    Case 50 To 100
                        pmotor = (1.1 + 0.05 * (50 - pw) / (100 - 50)) * pw
                    Case Else
                        pmotor = 1.05 * pw
                End Select
                DataGridView2.Rows.Add("Кота водно ниво ", Format(ee(a + 37), "###0.00") & "  м")
                DataGridView2.Rows.Add("Дебит на една помпа", Format(qbomba * 1000.0!, "#####0.00") & " л/с")
                DataGridView2.Rows.Add("Дебит помпена станция", Format(qnudo * 1000.0!, "#####0.00") & " л/с")
                DataGridView2.Rows.Add("Помпен напор", Format(hn, "###0.00") & " м")
                DataGridView2.Rows.Add("Ефект. на помпата", Format(pefecto, "##0.00") & " %")
                DataGridView2.Rows.Add("Смукателна височина", Format(hs, "####0.00") & " м")
                DataGridView2.Rows.Add("Мощност помпа", Format(pw, "###0.00") & " kW")
                DataGridView2.Rows.Add("Мощност мотор", Format(pmotor, "###0.00") & " kW")


            Case 25, 26
                'Turbina hidroeléctrica C.H.E. en el nudo XX
                'Turbina fotovoltaica C.H.E. en el nudo XX
                ' The sign is flipped so that turbine outflow shows as a positive value.
                qnudo = -rhs(ii)
                If ee(a + 1) <> 0.0! Then qd = qnudo / ee(a + 1)
                'rendimiento del nudo del tanque de carga
                If ee(a + 10) <> 0.0! Then hd = h1(ii) - ee(a + 9) * (1000.0 * qnudo / ee(a + 10)) ^ 2 - ee(a + 11)
                DataGridView2.Rows.Add("Получен дебит/турбина", Format(qd, "######0.0") & "  л/с")
                DataGridView2.Rows.Add("Номинален дебит/турбина", Format(ee(a + 14), "######0.0") & " л/с")
                DataGridView2.Rows.Add("Получен дебит C.H.E.", Format(qnudo * 1000.0!, "######0.0") & " л/с")
                DataGridView2.Rows.Add("Получен напор на турбината", Format(hd, "####0.00") & " м")
                ' The nominal head row takes its value from ee(a + 13) and its unit label is "%".
                DataGridView2.Rows.Add("Номинален напор на турбината", Format(ee(a + 13), "####0.00") & " %")

            Case 32
                'Estación de bombeo en el nudo XX con datos dependientes de su característica de la bomba de su depósito (la 1ª vale, la 2ª que pode ser negativo y la 3ª debe de ser positivo)
                qnudo = 0
                ' The node's flow is summed from every tramo whose first endpoint is ii.
                ' Module1.qo is qualified because the local qo array shadows it, and each term is
                ' divided by 1000.
                For j = 1 To ctramo
                    If nudos(j, 1) = ii Then qnudo = qnudo + Module1.qo(j) / 1000.0
                Next

                If ee(a + 1) <> 0.0! Then
                    qbomba = qnudo / ee(a + 1)
                Else
                    qbomba = 0.0
                End If
                'ee(a + 48), ee(a + 49), ee(a + 50)  son coeficientes de característica: Altura=ee(a+48)*Caudal^2+ ee(a+49)*Caudal+ ee(a+50).
                'ee(a + 35) es porcentaje de perdidas: ee(a + 35)*((1000*Caudal)/ee(a + 36))^2
                If ee(a + 36) <> 0.0! Then
                    hn = ee(a + 48) * qnudo ^ 2 + ee(a + 49) * qnudo + ee(a + 50) + ee(a + 35) * (1000 * qnudo / ee(a + 36)) ^ 2
                Else
                    hn = 0.0
                End If

                'Datos de las curvas de rendimiento
                m1 = ee(a + 4)
                For j = 5 To m1 + 4
                    po(j - 4) = ee(a + j) / 1000.0  'en C-town es l/min
                    qo(j - 4) = ee(a + j + 20)
                Next
                'Ajuste de la curva (numero de ptos./valores abscisa y ordenada/parábola de ajuste)
                If m1 <> 0 Then AJUSTE(m1, po, qo, pc)
                pefecto = pc(5) * qbomba ^ 4 + pc(4) * qbomba ^ 3 + _
                pc(3) * qbomba ^ 2 + pc(2) * qbomba + pc(1)

                'Datos de las curvas de altura de aspiración (NPSH), es decir, qo=hs
                For j = 5 To m1 + 4
                    po(j - 4) = ee(a + j) / 1000.0  'en C-town es l/min
                    qo(j - 4) = ee(a + j + 46)
                Next
                If m1 <> 0 Then AJUSTE(m1, po, qo, pc)
                hs = pc(5) * qbomba ^ 4 + pc(4) * qbomba ^ 3 + pc(3) * qbomba ^ 2 + pc(2) * qbomba + pc(1)

                'Potencia
                If pefecto <> 0.0! Then pw = 1000 * qbomba * hn / (1.02 * pefecto)
                ' This is the same motor-power banding as in the 13 to 24 branch, so any change
                ' must be made in both places.
                Select Case pw
                    Case 0 To 1
                        pmotor = 2 * pw
                    Case 1 To 2
                        pmotor = (2 + 0.5 * (1 - pw) / (2 - 1)) * pw
                    Case 2 To 5
                        pmotor = (1.5 + 0.25 * (2 - pw) / (5 - 2)) * pw
                    Case 5 To 10
                        pmotor = (1.25 + 0.1 * (5 - pw) / (10 - 5)) * pw
                    Case 10 To 50
                        pmotor = (1.15 + 0.05 * (10 - pw) / (50 - 10)) * pw
                    Case 50 To 100
                        pmotor = (1.1 + 0.05 * (50 - pw) / (100 - 50)) * pw
                    Case Else
                        pmotor = 1.05 * pw
                End Select
                DataGridView2.Rows.Add("Дебит на една помпа", Format(qbomba * 1000.0!, "#####0.00") & " л/с")
                DataGridView2.Rows.Add("Дебит помпена станция", Format(qnudo * 1000.0!, "#####0.00") & " л/с")
                DataGridView2.Rows.Add("Помпен напор", Format(hn, "###0.00") & " м")
                DataGridView2.Rows.Add("Ефект. на помпата", Format(pefecto, "##0.00") & " %")
                DataGridView2.Rows.Add("Смукателна височина", Format(hs, "####0.00") & " м")
                DataGridView2.Rows.Add("Мощност помпа", Format(pw, "###0.00") & " kW")
                DataGridView2.Rows.Add("Мощност мотор", Format(pmotor, "###0.00") & " kW")
            Case 35
                DataGridView2.Rows.Add("Получен дебит", Format(-rhs(ii) * 1000.0!, "#####0.00") & " л/с")
                DataGridView2.Rows.Add("Номинално налягане", Format(ee(a + 5), "###0.00") & " м")
                DataGridView2.Rows.Add("Получено налягане", Format(h1(ii) - zn(ii), "###0.00") & " м")
                ' Pressure above the nominal value counts as head loss and anything at or below it
                ' counts as 0. For example, 32 against 30 gives 2.00, while 28 against 30 gives
                ' 0.00.
                If (h1(ii) - zn(ii)) > ee(a + 5) Then
                    hh = h1(ii) - zn(ii) - ee(a + 5)
                Else
                    hh = 0.0
                End If
                DataGridView2.Rows.Add("Загуби на напор", Format(hh, "###0.00") & " м")
            Case 36
                DataGridView2.Rows.Add("Кота водно ниво", Format(ee(a + 3), "###0.00") & "  м")
                DataGridView2.Rows.Add("Дебит помпена станция", Format(ee(a + 1), "#####0.00") & " л/с")
                ' hi is h1 plus ee(a + 2) minus the level ee(a + 3), with no flow term, unlike
                ' type 37.
                hi = h1(ii) + ee(a + 2) - ee(a + 3)
                DataGridView2.Rows.Add("Помпен напор", Format(hi, "###0.00") & " м")
                ' ee(a + 4) holds a node number for the control node, and 0 means there is none,
                ' so those rows are skipped.
                jt = ee(a + 4)
                If jt <> 0 Then
                    DataGridView2.Rows.Add("Контролен възел", nudo(jt))
                    DataGridView2.Rows.Add("Изискуемо налягане в контролния възел", Format(ee(a + 5), "###0.00") & "  м")
                    ' Target and obtained flow are shown only when the control node's type is 34
                    ' or 0, and they are read from that node's own ee block at ijoe(jt).
                    If tnudo(jt) = 34 Or tnudo(jt) = 0 Then
                        ijt = ijoe(jt)
                        DataGridView2.Rows.Add("Зададен дебит в контролния възел", Format(ee(ijt + 1), "#####0.00") & "  л/с")
                        DataGridView2.Rows.Add("Получен дебит в контролния възел", Format(-rhs(jt) * 1000.0!, "#####0.00") & "  л/с")
                    End If
                End If
            Case 37
                DataGridView2.Rows.Add("Кота водно ниво ", Format(ee(a + 3), "###0.00") & "  м")
                ' The control node number is used here without the zero check that type 36
                ' applies.
                jt = CInt(ee(a + 4))
                DataGridView2.Rows.Add("Контролен възел", Trim(nudo(jt)))
                DataGridView2.Rows.Add("Необходим дебит", Format(rhs(ii) * 1000.0!, "####0.00") & "  л/с")
                DataGridView2.Rows.Add("Изискуемо налягане в контролния възел", Format(ee(a + 5), "###0.00") & "  м")
                ' hi adds a term in the square of rhs/ee(a + 1), scaled by ee(a + 2), to h1, then
                ' subtracts the level ee(a + 3).
                hi = h1(ii) + ee(a + 2) * (rhs(ii) / ee(a + 1)) ^ 2 - ee(a + 3)
                DataGridView2.Rows.Add("Получен помпен напор", Format(hi, "###0.00") & " м")
                DataGridView2.Rows.Add("Получен напор за контролния възел", Format(h1(jt) - zn(jt), "###0.00") & "  м")
        End Select
    End Sub
    ''' <summary>
    ''' Returns the node number of the i-th special node, counting from 1 in node order. For
    ''' example, with special nodes 3, 7 and 9, i = 2 returns 7. When fewer than i exist it returns
    ''' the count instead, so i = 5 returns 3.
    ''' </summary>
    Public Function NodoEspecial(ByVal i) As Integer
        Dim j As Integer, v As Integer
        v = 0
        For j = 1 To cnudo
            Select Case tnudo(j)
                ' This code set must stay identical to the filter in Form13_Load.
                Case 8, 9, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 32, 35, 36, 37
                    v = v + 1
                    If v = i Then NodoEspecial = j : Exit Function
            End Select
        Next
        NodoEspecial = v
    End Function
End Class
