''' <summary>
''' Lists the network nodes whose type code is in one fixed set, and shows a two-column table of
''' captions and formatted result values for the node picked in the list. Load fills the list from
''' nudo, sets up the grid and shows the first listed node. A click on the list maps the clicked
''' position back to a node index through NodoEspecial, and ResultadosPorTipoDeNodo then reads that
''' node's values from the shared arrays ee, zn, vmaxn and qvmaxn. The type set in Load and the one
''' in NodoEspecial must stay identical, or list positions and node indices drift apart.
''' </summary>
Public Class Form13

    Private Sub Form13_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        Me.Close()
    End Sub

    Private Sub Form13_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim jj As Integer = 0

        ' Nodes are scanned in index order, so the n-th list entry is the n-th node with a listed
        ' type, which is the count NodoEspecial repeats.
        For i = 1 To cnudo
            Select Case tnudo(i)

                Case 1
                Case 2
                Case 3
                Case 4
                Case 5
                Case 6
                Case 10
                Case 11
                Case 12
                Case 15
                Case 16
                Case 17
                Case 18
                Case 19
                Case 20
                Case 21
                Case 22
                Case 23
                Case 24
                Case 26
                Case 27
                Case 48
                Case Else
                    ' Jumping to the label before Next skips the Add for node types that have no
                    ' result layout below.
                    GoTo cont33
            End Select

            ListBox1.Items.Add(nudo(i))

            If jj = 0 Then
                jj = i
            End If
cont33:
        Next i

        ' Preselecting the first entry keeps the highlighted row in step with the results shown by
        ' the call at the end of Load.
        If ListBox1.Items.Count > 0 Then
            ListBox1.SelectedIndex = 0
        End If

        DataGridView2.ColumnCount = 2
        DataGridView2.Columns(0).Name = "Резултат"
        DataGridView2.Columns(1).Name = "Стойност"
        DataGridView2.Columns("Резултат").ReadOnly = True
        DataGridView2.Columns("Стойност").ReadOnly = True
        DataGridView2.AutoResizeColumns()
        ' AutoSizeColumnsMode is assigned again further down, and the later Fill value is the one
        ' that stays in effect.
        DataGridView2.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        DataGridView2.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
        DataGridView2.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView2.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight

        ' With sorting turned off, rows keep the order in which ResultadosPorTipoDeNodo adds them.
        DataGridView2.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView2.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView2.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

        jj = NodoEspecial(1)

        ResultadosPorTipoDeNodo(jj)

    End Sub

    Private Sub ListBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.Click
        Dim i As Integer
        Dim ii As Integer
        ' SelectedIndex is zero-based while NodoEspecial counts matches from 1, hence the +1.
        i = ListBox1.SelectedIndex + 1

        ii = NodoEspecial(i)

        ResultadosPorTipoDeNodo(ii)

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Sub ResultadosPorTipoDeNodo(ByVal ii As Integer)

        ' ijoe gives the node's base offset into ee, and every value below sits at a fixed
        ' distance from it, e.g. a base of 100 makes ee(i + 16) read ee(116).
        Dim i As Integer = ijoe(ii)

        ' Clearing first makes each call replace the table instead of appending to the previous
        ' node's rows.
        DataGridView2.Rows.Clear()

        Select Case tnudo(ii)

            Case 1
                DataGridView2.Rows.Add("Макс. обем въздух (по винкесел)", Format(ee(i + 15), "####0.0") & " м3")
                DataGridView2.Rows.Add("Макс. в.ниво (спрямо възела)", Format(ee(i + 16), "###0.00") & " м")
                DataGridView2.Rows.Add("Мин. в.ниво (спрямо възела)", Format(ee(i + 17), "###0.00") & " м")
                ' Rebases a level from the node to the vessel bottom; with ee(i+16)=5, ee(i+3)=12
                ' and zn=10 this gives 5-(12-10)=3.00 м.
                DataGridView2.Rows.Add("Макс. в.ниво спрямо дъното на видкесела", Format(ee(i + 16) - (ee(i + 3) - zn(ii)), "###0.00") & " м")
                DataGridView2.Rows.Add("Мин. в.ниво спрямо дъното на видкесела", Format(ee(i + 17) - (ee(i + 3) - zn(ii)), "###0.00") & " м")
                ' Inflow is stored as a negative value, so it is negated; both flows are
                ' multiplied by 1000 to show in л/с.
                DataGridView2.Rows.Add("Макс. дебит втичане към виндкесела", Format(-ee(i + 20) * 1000, "#####0.00") & " л/с")
                DataGridView2.Rows.Add("Макс. дебит изтичане от виндкесела", Format(ee(i + 19) * 1000, "#####0.00") & " л/с")
                ' Minimum level above the bottom as a percentage of ee(i+4)-ee(i+3); with
                ' ee(i+17)=4, ee(i+3)=12, zn=10 and ee(i+4)=22 this gives (4-2)*100/10=20.00 %.
                DataGridView2.Rows.Add("Резерв вода", Format(((ee(i + 17) - (ee(i + 3) - zn(ii))) * 100 / (ee(i + 4) - ee(i + 3))), "##0.00") & " %")


            Case 2

                DataGridView2.Rows.Add("Макс. в.ниво (спрямо възела)", Format(ee(i + 16), "###0.00") & " м")
                DataGridView2.Rows.Add("Мин. в.ниво (спрямо възела)", Format(ee(i + 17), "###0.00") & " м")
                DataGridView2.Rows.Add("Макс. в.ниво спрямо дъното на кулата", Format(ee(i + 16) - (ee(i + 3) - zn(ii)), "###0.00") & "м")
                DataGridView2.Rows.Add("Мин. в.ниво спрямо дъното на кулата", Format(ee(i + 17) - (ee(i + 3) - zn(ii)), "###0.00") & "м")
                DataGridView2.Rows.Add("Макс. дебит втичане към кулата", Format(-ee(i + 20) * 1000, "#####0.00") & " л/с")
                DataGridView2.Rows.Add("Макс. дебит изтичане от кулата", Format(ee(i + 19) * 1000, "#####0.00") & " л/с")


            Case 3
                DataGridView2.Rows.Add("Мин. в.ниво (спрямо възела)", Format(ee(i + 17), "###0.00") & "м")     'purvonachalno sand
                DataGridView2.Rows.Add("Мин в.ниво спрямо дъното на видкесела", Format(ee(i + 17) - (ee(i + 3) - zn(ii)), "###0.00") & "м")


            Case 4
                DataGridView2.Rows.Add("Мин. в.ниво (спрямо възела)", Format(ee(i + 12), "###0.00") & "м")
                ' Flow is divided by ee(i + 5) before scaling to л/с, and the next row divides by
                ' the same value.
                DataGridView2.Rows.Add("Макс. дебит въздух (по въздушник)", Format(qvmaxn(ii) * 1000 / ee(i + 5), "###0.00") & " л/с")
                ' 0.7854 is π/4, so ee(i + 5) times π/4·d² is the total area of circles whose
                ' diameter ee(i + 2) is taken in mm and converted to m.
                DataGridView2.Rows.Add("Макс. дебит въздух (по въздушник)", Format(qvmaxn(ii) / (ee(i + 5) * 0.7854 * (0.001 * ee(i + 2)) ^ 2), "###0.00") & "м/s")

            Case 5, 6
                DataGridView2.Rows.Add("Макс. обем въздух", Format(vmaxn(ii), "###0.0") & "м3")
                DataGridView2.Rows.Add("Макс. дебит въздух (по въздушник)", Format(qvmaxn(ii) * 1000 / ee(i + 1), "###0.00 л/с"))
                ' With qvmaxn=0.15708, ee(i+1)=2 and ee(i+2)=100, the area is
                ' 2*0.7854*0.1^2=0.015708 and the velocity is 10.00.
                DataGridView2.Rows.Add("Макс. въздуш. скорост", Format(qvmaxn(ii) / (ee(i + 1) * 0.7854 * (0.001 * ee(i + 2)) ^ 2), "###0.00") & "м/s")

            Case 10, 11, 12
                DataGridView2.Rows.Add("Макс. дебит", Format(ee(i + 6) * 1000, "####0.00") & " л/с")

            ' The negation shows reverse values as positive numbers.
            Case 15, 16, 48
                DataGridView2.Rows.Add("Макс. обратни обороти/минута", Format(-ee(i + 42) * ee(i + 2), "####0.0"))
                DataGridView2.Rows.Add("Макс. обратен дебит", Format(-ee(i + 43) * 1000, "###0.00 л/с"))

            ' Same rows as case 1, read from a different block of offsets: 63/64 for levels, 40/41
            ' for the level base, 69/70 for flows.
            Case 17, 18
                DataGridView2.Rows.Add("Макс. обем въздух (по винкесел)", Format(ee(i + 62), "####0.0") & " м3")
                DataGridView2.Rows.Add("Макс. в.ниво (спрямо възела)", Format(ee(i + 63), "###0.00") & "м")
                DataGridView2.Rows.Add("Мин. в.ниво (спрямо възела)", Format(ee(i + 64), "###0.00") & "м")
                DataGridView2.Rows.Add("Макс. в.ниво спрямо дъното на видкесела", Format(ee(i + 63) - (ee(i + 40) - zn(ii)), "###0.00") & "м")
                DataGridView2.Rows.Add("Мин. в.ниво спрямо дъното на видкесела", Format(ee(i + 64) - (ee(i + 40) - zn(ii)), "###0.00") & "м")
                DataGridView2.Rows.Add("Макс. дебит втичане към виндкесела", Format(-ee(i + 70) * 1000, "#####0.00") & " л/с")
                DataGridView2.Rows.Add("Макс. дебит изтичане от виндкесела", Format(ee(i + 69) * 1000, "#####0.00") & " л/с")
                DataGridView2.Rows.Add("Резерв вода", Format(((ee(i + 64) - (ee(i + 40) - zn(ii))) * 100 / (ee(i + 41) - ee(i + 40))), "") & " %")

            ' Same rows as case 2, with the shifted offsets used by cases 17 and 18.
            Case 19, 20
                DataGridView2.Rows.Add("Макс. в.ниво (спрямо възела)", Format(ee(i + 63), "##0.0") & "м")
                DataGridView2.Rows.Add("Мин. в.ниво (спрямо възела)", Format(ee(i + 64), "###0.00") & "м")
                DataGridView2.Rows.Add("Макс. в.ниво спрямо дъното на кулата", Format(ee(i + 63) - (ee(i + 40) - zn(ii)), "###0.00") & "м")
                DataGridView2.Rows.Add("Мин. в.ниво спрямо дъното на кулата", Format(ee(i + 64) - (ee(i + 40) - zn(ii)), "###0.00") & "м")
                DataGridView2.Rows.Add("Макс. дебит втичане към кулата", Format(-ee(i + 70) * 1000, "#####0.00") & " л/с")
                DataGridView2.Rows.Add("Макс. дебит изтичане от кулата", Format(ee(i + 69) * 1000, "#####0.00") & " л/с")

            Case 21
                DataGridView2.Rows.Add("Мин. в.ниво (спрямо възела)", Format(ee(i + 64), "##0.0") & "м")

            Case 22
                DataGridView2.Rows.Add("Мин. в.ниво (спрямо възела)", Format(ee(i + 64), "##0.0") & "м")
                ' Same flow and velocity formulas as cases 5 and 6, with the count and diameter
                ' taken from ee(i + 42) and ee(i + 43).
                DataGridView2.Rows.Add("Макс. дебит въздух (по въздушник)", Format(qvmaxn(ii) * 1000 / ee(i + 42), "###0.00") & " л/с")
                DataGridView2.Rows.Add("Макс. въздуш. скорост", Format(qvmaxn(ii) / (ee(i + 42) * 0.7854 * (0.001 * ee(i + 43)) ^ 2), "###0.00") & "м/s")

            Case 23, 24
                DataGridView2.Rows.Add("Макс. дебит", Format(ee(i + 43) * 1000, "####0.00") & " л/с")

            Case 26
                DataGridView2.Rows.Add("Макс. обратни обороти/минута", Format(ee(i + 2) * ee(i + 18), "####0.00"))

            Case 27
                DataGridView2.Rows.Add("T установяване-обороти", Format(ee(i + 19) * ee(i + 18), "####0.00") & " s")
                DataGridView2.Rows.Add("Т установяване-мощност", Format(ee(i + 20), "###0.00") & " s")

            ' Types not listed here leave the grid empty after the Clear above.
            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' Returns the node index of the i-th node, counted from 1, whose type is in the listed set.
    ''' </summary>
    Function NodoEspecial(ByVal i) As Integer

        Dim k As Integer = 0
        Dim ii As Integer

        For ii = 1 To cnudo

            Select Case tnudo(ii)

                ' This set must match the cases in Form13_Load, because list positions are turned
                ' into node indices through this count.
                Case 1, 2, 3, 4, 5, 6, 10, 11, 12, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 26, 27, 48
                    k = k + 1
                    If k = i Then Return ii

                Case Else

            End Select

        Next

        ' Reached only when fewer than i nodes match; k then holds the number of matches, not a
        ' node index.
        Return k

    End Function

End Class
