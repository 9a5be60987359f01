' Splits each reach of a pipe network into sub-reaches for a numerical method and shows the result
' in a grid. A time step dt is taken as lamaxt divided by the user's divisor cstra. Each reach's
' point count and its adjusted wave speed acor are then derived from dt, its length and its wave
' speed. Load builds the table and grid style once, and Button1 later rewrites only the derived
' columns of the same rows. If the total point count would exceed dimen, Button1 lowers the
' divisor until it fits. It then calls TextBox1_Click to recompute puntos and acor for the chosen
' divisor.
Imports System.Data
Public Class Form2
    ''' <summary>
    ''' Filled by the Detcstrmax calls in Load and Button1, and read by TextBox1_Click, which has no
    ''' such call of its own, so Load must run before that handler.
    ''' </summary>
    Dim lamaxt As Single
    ''' <summary>
    ''' Its name must match the MappingName given to the grid table style below, or that style and
    ''' its column widths are not applied.
    ''' </summary>
    Dim myDataTable As New DataTable("TablaDiscretizacion")
    Private Sub Form2_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Text = Me.Text + " - " + Nombre
        Dim i, col, cc, cman As Integer
        ' The values left in lamaxt and cman by this call feed dt here and Label3 at the end of
        ' Load.
        Detcstrmax(cstrmax, lamaxt, cman)
        dt = lamaxt / cstra

        For i = 1 To ctramo
            If TTRAMO(i) <> 3 Then 'solo para tramos de tuberia y bombas
                col = indice(i)
                ' A zero-length reach gets a single point and keeps its wave speed unchanged, so
                ' its speed difference shows as 0.
                If longi(i) = 0 Then
                    puntos(i) = 1
                    acor(i) = a(col)
                    cc = 2
                Else
                    ' Fix(x + 1.5) equals x rounded to the nearest whole number plus one, so the
                    ' sub-reach count is L/(a·dt) rounded. With L=100, a=1000 and dt=0.03, x=3.33,
                    ' which gives 4 points and 3 sub-reaches.
                    puntos(i) = Fix(longi(i) / (dt * a(col)) + 1.5)
                    ' A reach shorter than half of a·dt would round to one point, and forcing two
                    ' keeps at least one sub-reach and a non-zero divisor on the next line.
                    If puntos(i) = 1 Then puntos(i) = 2
                    cc = puntos(i)
                    ' This is the speed at which a wave crosses each sub-reach in exactly one dt.
                    ' In the example above it is 100/(0.03·3) ≈ 1111.1 m/s, about 11.1% above a.
                    acor(i) = longi(i) / (dt * (puntos(i) - 1))
                End If

            End If
        Next
        ' The ten columns are built one by one, and their ColumnName strings are reused verbatim
        ' as row keys here, in Button1 and as MappingName in the grid style, so a rename must be
        ' made in all three places.
        Dim CD1 As New DataColumn
        CD1.DataType = Type.GetType("System.Int32")
        CD1.ColumnName = "№"
        CD1.AutoIncrement = False
        CD1.ReadOnly = True
        CD1.Unique = True
        myDataTable.Columns.Add(CD1)

        Dim CD2 As New DataColumn
        CD2.DataType = Type.GetType("System.String")
        CD2.ColumnName = "Участък"
        CD2.AutoIncrement = False
        CD2.ReadOnly = False
        CD2.Unique = False
        myDataTable.Columns.Add(CD2)

        Dim CD3 As New DataColumn
        CD3.DataType = Type.GetType("System.String")
        CD3.ColumnName = "От възел"
        CD3.AutoIncrement = False
        CD3.ReadOnly = False
        CD3.Unique = False
        myDataTable.Columns.Add(CD3)

        Dim CD4 As New DataColumn
        CD4.DataType = Type.GetType("System.String")
        CD4.ColumnName = "До възел"
        CD4.AutoIncrement = False
        CD4.ReadOnly = False
        CD4.Unique = False
        myDataTable.Columns.Add(CD4)

        Dim CD5 As New DataColumn
        CD5.DataType = Type.GetType("System.Single")
        CD5.ColumnName = "Дължина (м)"
        CD5.AutoIncrement = False
        CD5.ReadOnly = False
        CD5.Unique = False
        myDataTable.Columns.Add(CD5)

        Dim CD6 As New DataColumn
        CD6.DataType = Type.GetType("System.Single")
        CD6.ColumnName = "В. скор. a (м/s) (м/s)"
        CD6.AutoIncrement = False
        CD6.ReadOnly = False
        CD6.Unique = False
        myDataTable.Columns.Add(CD6)

        Dim CD7 As New DataColumn
        CD7.DataType = Type.GetType("System.Single")
        CD7.ColumnName = "а модиф. (м/с)"
        CD7.AutoIncrement = False
        CD7.ReadOnly = False
        CD7.Unique = False
        myDataTable.Columns.Add(CD7)

        Dim CD8 As New DataColumn
        CD8.DataType = Type.GetType("System.Single")
        CD8.ColumnName = "Разлика (%)"
        CD8.AutoIncrement = False
        CD8.ReadOnly = False
        CD8.Unique = False
        myDataTable.Columns.Add(CD8)

        Dim CD9 As New DataColumn
        CD9.DataType = Type.GetType("System.Int32")
        CD9.ColumnName = "Подучастъци"
        CD9.AutoIncrement = False
        CD9.ReadOnly = False
        CD9.Unique = False
        myDataTable.Columns.Add(CD9)

        Dim CD10 As New DataColumn
        CD10.DataType = Type.GetType("System.Single")
        CD10.ColumnName = "dx"
        CD10.AutoIncrement = False
        CD10.ReadOnly = False
        CD10.Unique = False
        myDataTable.Columns.Add(CD10)

        Dim myNewRow As DataRow
        ' One row is added for every reach, including type 3 reaches that the loop above skips, so
        ' row i-1 always belongs to reach i.
        For i = 1 To ctramo
            myNewRow = myDataTable.NewRow()

            myNewRow("№") = i
            myNewRow("Участък") = tramo(i)
            myNewRow("От възел") = nudo(nudos(i, 1))
            myNewRow("До възел") = nudo(nudos(i, 2))
            myNewRow("Дължина (м)") = longi(i)
            col = indice(i)
            myNewRow("В. скор. a (м/s) (м/s)") = a(col)
            ' Format returns text rounded to two decimals, and the DataTable converts it back to
            ' the column's Single type.
            myNewRow("а модиф. (м/с)") = Format(acor(i), "N")
            ' Reaches with a non-positive wave speed would divide by zero, so their difference is
            ' set to 0 instead.
            If a(col) > 0 Then
                myNewRow("Разлика (%)") = Format(100 * Math.Abs(a(col) - acor(i)) / a(col), "N")
            Else
                myNewRow("Разлика (%)") = 0
            End If

            ' The sub-reach count is points minus one, so a zero-length reach shows 0 sub-reaches
            ' and a dx of 0.
            myNewRow("Подучастъци") = (puntos(i) - 1)

            If puntos(i) > 1 Then
                myNewRow("dx") = Format(longi(i) / (puntos(i) - 1), "N")
            Else
                myNewRow("dx") = 0
            End If
            myDataTable.Rows.Add(myNewRow)

        Next

        Dim ts As New DataGridTableStyle
        ts.MappingName = "TablaDiscretizacion"

        Dim tsNumero As New DataGridTextBoxColumn
        With tsNumero
            .MappingName = "№"
            .HeaderText = "№  "
            ' Only the number column gets an explicit width, sized as header characters times the
            ' font's line height.
            .Width = CInt(.HeaderText.Length * Me.Font.GetHeight)
            .Alignment = HorizontalAlignment.Center
        End With
        ts.GridColumnStyles.Add(tsNumero)

        Dim tsTramo As New DataGridTextBoxColumn
        With tsTramo
            .MappingName = "Участък"
            .HeaderText = "Участък "
            .Alignment = HorizontalAlignment.Center
        End With
        ts.GridColumnStyles.Add(tsTramo)

        Dim tsnudoinicio As New DataGridTextBoxColumn
        With tsnudoinicio
            .MappingName = "От възел"
            .HeaderText = "От възел  "
            .Alignment = HorizontalAlignment.Center
        End With
        ts.GridColumnStyles.Add(tsnudoinicio)

        Dim tsnudofinal As New DataGridTextBoxColumn
        With tsnudofinal
            .MappingName = "До възел"
            .HeaderText = "До възел  "
            .Alignment = HorizontalAlignment.Center
        End With
        ts.GridColumnStyles.Add(tsnudofinal)

        Dim tsLongitud As New DataGridTextBoxColumn
        With tsLongitud
            .MappingName = "Дължина (м)"
            .HeaderText = "Дължина (м) "
            .Alignment = HorizontalAlignment.Center
        End With
        ts.GridColumnStyles.Add(tsLongitud)

        Dim tsVelocidad As New DataGridTextBoxColumn
        With tsVelocidad
            .MappingName = "В. скор. a (м/s) (м/s)"
            .HeaderText = "В. скор. a (м/s) (м/s) "
            .Alignment = HorizontalAlignment.Center
        End With
        ts.GridColumnStyles.Add(tsVelocidad)

        Dim tsaMod As New DataGridTextBoxColumn
        With tsaMod
            .MappingName = "а модиф. (м/с)"
            .HeaderText = "а модиф. (м/с)"
            .Alignment = HorizontalAlignment.Center
        End With
        ts.GridColumnStyles.Add(tsaMod)

        Dim tsdifa As New DataGridTextBoxColumn
        With tsdifa
            .MappingName = "Разлика (%)"
            .HeaderText = "Разлика (%) "
            .Alignment = HorizontalAlignment.Center
        End With
        ts.GridColumnStyles.Add(tsdifa)

        Dim tspuntos As New DataGridTextBoxColumn
        With tspuntos
            .MappingName = "Подучастъци"
            .HeaderText = "Подучастъци  "
            .Alignment = HorizontalAlignment.Center
        End With
        ts.GridColumnStyles.Add(tspuntos)

        Dim tsdx As New DataGridTextBoxColumn
        With tsdx
            .MappingName = "dx"
            .HeaderText = "dx "
            .Alignment = HorizontalAlignment.Center
        End With
        ts.GridColumnStyles.Add(tsdx)

        DataGrid1.TableStyles.Add(ts)

        DataGrid1.DataSource = myDataTable

        ' Label5 shows points minus one per reach, using the cpunto value already in place when
        ' the form opens, since Load does not recount it.
        Label3.Text = cman
        Label5.Text = cpunto - ctramo
        Label7.Text = dt
        TextBox1.Text = Str(cstra)
    End Sub
    ''' <summary>
    ''' The same discretisation as in Load, using the divisor already stored in cstra. It also
    ''' totals cpunto, which Button1 needs to check against dimen.
    ''' </summary>
    Private Sub TextBox1_Click(sender As System.Object, e As System.EventArgs) Handles TextBox1.Click
        Dim i, col, cc As Integer

        dt = lamaxt / cstra
        cpunto = 0
        For i = 1 To ctramo
            If TTRAMO(i) <> 3 Then 'solo para tramos de tuberia y bombas
                col = indice(i)
                If longi(i) = 0 Then
                    puntos(i) = 1
                    acor(i) = a(col)
                    ' A zero-length reach still adds two to cpunto, although its puntos stays at
                    ' 1.
                    cc = 2
                Else
                    puntos(i) = Fix(longi(i) / (dt * a(col)) + 1.5)
                    If puntos(i) = 1 Then puntos(i) = 2
                    cc = puntos(i)
                    acor(i) = longi(i) / (dt * (puntos(i) - 1))
                End If
                cpunto = cpunto + cc
            End If
        Next
    End Sub

    ''' <summary>
    ''' Applies a divisor typed by the user, caps the total point count at dimen, and refreshes the
    ''' derived grid columns in place.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Dim i, col, cc, cman As Integer
        ' Calling this again restores cstrmax and lamaxt before validation, which matters because
        ' an earlier click may have lowered cstrmax.
        Detcstrmax(cstrmax, lamaxt, cman)
        ' A value below 1 or above cstrmax is rejected and the text box goes back to the current
        ' cstra.
        If Val(TextBox1.Text) >= 1 And Val(TextBox1.Text) <= cstrmax Then
            cstra = Val(TextBox1.Text)
            dt = lamaxt / cstra
            cpunto = 0
            For i = 1 To ctramo
                If TTRAMO(i) <> 3 Then 'solo para tramos de tuberia y bombas
                    col = indice(i)
                    If longi(i) = 0 Then
                        puntos(i) = 1
                        acor(i) = a(col)
                        cc = 2
                    Else
                        puntos(i) = Fix(longi(i) / (dt * a(col)) + 1.5)
                        If puntos(i) = 1 Then puntos(i) = 2
                        cc = puntos(i)
                        acor(i) = longi(i) / (dt * (puntos(i) - 1))
                    End If
                    cpunto = cpunto + cc
                End If
            Next
            If cpunto > dimen Then
                ' The first guess scales the divisor by the ratio of sub-reach counts. With
                ' cstrmax=50, dimen=1000, ctramo=20 and cpunto=1500, it gives Int(50·980/1480 +
                ' 1.5) = 34. The loop then decrements before counting, so 33 is the first value
                ' tested.
                cstrmax = CInt(Int(cstrmax * (dimen - ctramo) / (cpunto - ctramo) + 1.5))
                ' Each pass lowers cstrmax by one and recounts points with the same rounding until
                ' the total fits in dimen. cstra then takes that cstrmax, and puntos and acor,
                ' which fill the grid, are computed again from it.
                Do
                    cstrmax = cstrmax - 1
                    dt = lamaxt / cstrmax
                    cpunto = 0
                    For i = 1 To ctramo
                        If TTRAMO(i) <> 3 Then 'solo para tramos de tuberia y bombas
                            col = indice(i)
                            If longi(i) = 0 Then
                                cc = 2
                            Else
                                ' The count here repeats the rounding of the main loop but writes
                                ' nothing to puntos or acor, so the search does not disturb the
                                ' arrays.
                                cc = CInt(Fix(longi(i) / (dt * a(col)) + 1.5))
                                If cc = 1 Then cc = 2
                            End If
                            cpunto = cpunto + cc
                        End If
                    Next
                Loop Until cpunto <= dimen
                cstra = cstrmax
                TextBox1.Text = Str(cstra)
                ' Reruns the point calculation with the reduced cstra, so that puntos, acor and
                ' cpunto match the divisor finally chosen.
                TextBox1_Click(sender, e)
            End If
            ' DataTable rows are zero-based while reaches start at 1. Only the derived columns are
            ' rewritten here, and name, nodes, length and a stay as Load set them.
            For i = 1 To ctramo
                col = indice(i)
                myDataTable.Rows(i - 1).Item("а модиф. (м/с)") = Format(acor(i), "N")
                If a(col) > 0 Then
                    myDataTable.Rows(i - 1).Item("Разлика (%)") = Format(100 * (Math.Abs(a(col) - acor(i))) / a(col), "N")
                Else
                    myDataTable.Rows(i - 1).Item("Разлика (%)") = 0
                End If

                myDataTable.Rows(i - 1).Item("Подучастъци") = puntos(i) - 1

                If puntos(i) > 1 Then
                    myDataTable.Rows(i - 1).Item("dx") = Format(longi(i) / (puntos(i) - 1), "N")
                Else
                    myDataTable.Rows(i - 1).Item("dx") = 0
                End If
            Next
            ' Rebinding the same table makes the grid show the changed values.
            DataGrid1.DataSource = myDataTable
            ' Both labels show the values left by the path taken, either the direct calculation or
            ' the capped one after TextBox1_Click.
            Label5.Text = cpunto - ctramo
            Label7.Text = dt
        Else
            TextBox1.Text = Str(cstra)
        End If
    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        ' Shows a fixed explanation of the sub-reach division. It says that more sub-reaches
        ' change the wave speed less but slow the simulation, and that the user may try other
        ' divisions.
        ShowMsg("За целите на числения метод който се използва, всеки участък от тръбната система се разделя на подучастъци, и съответно се модифицира (променя) скоростта на разпространение на вълната а." + vbCrLf + vbCrLf + "Колкото по-голям е броят на подучастъците, по-точно е численото решение и по-малка е промяната на дадената скорост на разпространение на вълната 'а´, но в същото време по-бавно е изпълнението на моделирането." + vbCrLf + vbCrLf + "В тази табла се предлага едно деление в подучастъци, в известен смисъл оптимално, но ползвателя може да го промени и преизчисли." + vbCrLf + vbCrLf + "Най-доброто деление е онова при което промените на скоростта на разпространение на вълната а са неголеми, без да е прекалено дълго времето за моделиране." + vbCrLf + vbCrLf + "В някои случаи ползвателя може да опита с различни деления, за да намери най-доброто.", ShowMsgImage.Info, "ДЕЛЕНИЕ В ПОДУЧАСТЪЦИ")

    End Sub
End Class
