' Shows per-pipe results for the current model in a grid, one row for each index from 1 to ctramo.
' Load stops when errores reports any error. Otherwise it builds an eleven-column DataTable and
' fills its rows from module-level arrays between cu and rcu. The roughness column is named after
' the friction formula held in formula. Column widths are measured with a temporary Graphics, and
' the grid is bound through a table style mapped to TablaTramos. The same Select on formula is
' repeated for the column, the row value and the style, so all three must stay in step.
Imports System.Drawing.Printing

Public Class Form4
    ''' <summary>
    ''' Name must match TableStyle.MappingName set further down.
    ''' </summary>
    Dim myDataTable As New DataTable("TablaTramos")

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Form4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If errores() > 0 Then Exit Sub
        Me.Text += " - " + Nombre

        ' Locals cc and dia share names with module arrays, which is why the loop reads those
        ' arrays as Module1.cc and Module1.dia.
        Dim cc, dia, velocidad As Single
        Dim i, n1, n2 As Integer


        Dim myDataColumn As DataColumn

        myDataColumn = New DataColumn()
        myDataColumn.DataType = Type.GetType("System.Int32")
        myDataColumn.ColumnName = "№"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = True
        myDataColumn.Unique = True
        myDataTable.Columns.Add(myDataColumn)

        myDataColumn = New DataColumn()
        myDataColumn.DataType = Type.GetType("System.String")
        myDataColumn.ColumnName = "Участък"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False
        myDataTable.Columns.Add(myDataColumn)

        myDataColumn = New DataColumn()
        myDataColumn.DataType = Type.GetType("System.Int16")
        myDataColumn.ColumnName = "Тип"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False
        myDataTable.Columns.Add(myDataColumn)

        myDataColumn = New DataColumn()
        myDataColumn.DataType = Type.GetType("System.String")
        myDataColumn.ColumnName = "От възел"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False
        myDataTable.Columns.Add(myDataColumn)

        myDataColumn = New DataColumn()
        myDataColumn.DataType = Type.GetType("System.String")
        myDataColumn.ColumnName = "До възел"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False
        myDataTable.Columns.Add(myDataColumn)

        myDataColumn = New DataColumn()
        myDataColumn.DataType = Type.GetType("System.Single")
        myDataColumn.ColumnName = "Дължина (м)"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False
        myDataTable.Columns.Add(myDataColumn)

        ' The header depends on formula: H gives a Hazen-Williams C column, M a Manning n column,
        ' and D or an empty string a roughness-in-mm column.
        myDataColumn = New DataColumn()
        myDataColumn.DataType = Type.GetType("System.Single")
        Select Case formula
            Case "H"
                myDataColumn.ColumnName = "C на Хазен-Уйлямс"
            Case "M"
                myDataColumn.ColumnName = "n на Манинг"
            Case "D", ""
                myDataColumn.ColumnName = "Грапавина (мм)"
        End Select

        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False
        myDataTable.Columns.Add(myDataColumn)

        myDataColumn = New DataColumn()
        myDataColumn.DataType = Type.GetType("System.Single")
        myDataColumn.ColumnName = "Диаметър (мм)"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False
        myDataTable.Columns.Add(myDataColumn)

        myDataColumn = New DataColumn()
        myDataColumn.DataType = Type.GetType("System.Single")
        myDataColumn.ColumnName = "Дебит (л/с)"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False
        myDataTable.Columns.Add(myDataColumn)

        myDataColumn = New DataColumn()
        myDataColumn.DataType = Type.GetType("System.Single")
        myDataColumn.ColumnName = "Скорост (м/с)"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False
        myDataTable.Columns.Add(myDataColumn)

        myDataColumn = New DataColumn()
        myDataColumn.DataType = Type.GetType("System.Single")
        myDataColumn.ColumnName = "Загуба на напор (м)"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False
        myDataTable.Columns.Add(myDataColumn)

        cu()
        ' Each pipe's end-node indices come from columns 1 and 2 of nudos; they index nudo for the
        ' node names and h1 for the head loss.
        For i = 1 To ctramo
            n1 = nudos(i, 1)
            n2 = nudos(i, 2)
            ' Properties are read through indice(i) rather than i, so the entry used can differ
            ' from the pipe index.
            cc = Module1.cc(indice(i))
            dia = Module1.dia(indice(i))
            ' A zero diameter would make the area zero, so speed is reported as 0 instead of
            ' dividing by it.
            If dia = 0 Then
                velocidad = 0
            Else
                ' 0.7854 is pi/4, making the divisor the pipe's cross-section area, and the
                ' absolute value keeps speed positive whatever the flow direction; for qo of 0.01
                ' and dia of 0.1 this is 0.01 / 0.007854, about 1.27.
                velocidad = Math.Abs(qo(i)) / (0.7854 * dia ^ 2) ' [m/s]
            End If
            Dim myDataRow As DataRow
            myDataRow = myDataTable.NewRow()
            myDataRow("№") = i
            myDataRow("Участък") = tramo(i)
            myDataRow("Тип") = TTRAMO(i)
            myDataRow("От възел") = nudo(nudos(i, 1))
            myDataRow("До възел") = nudo(nudos(i, 2))
            myDataRow("Дължина (м)") = longi(i)
            ' Only the case matching the column created above is written, so the row never refers
            ' to a column the table lacks.
            Select Case formula
                Case "H"
                    myDataRow("C на Хазен-Уйлямс") = cc
                Case "M"
                    myDataRow("n на Манинг") = cc
                Case "D", ""
                    myDataRow("Грапавина (мм)") = cc
            End Select
            ' dia is multiplied by 1000 for the millimetre column, so 0.1 shows as 100.
            myDataRow("Диаметър (мм)") = 1000 * dia
            ' Flow keeps its sign and is scaled by 1000 for the l/s column, while speed and head
            ' loss are shown as absolute values.
            myDataRow("Дебит (л/с)") = Format(1000 * qo(i), "N")
            myDataRow("Скорост (м/с)") = Format(velocidad, "N")
            ' Head loss is the absolute difference of the two end-node heads, e.g. 105.3 and 102.1
            ' give 3.2, so it is positive in either flow direction.
            myDataRow("Загуба на напор (м)") = Format(Math.Abs(h1(n1) - h1(n2)), "N")
            myDataTable.Rows.Add(myDataRow)
        Next

        Dim TableStyle As New DataGridTableStyle
        TableStyle.MappingName = "TablaTramos"

        ' A Graphics from the form is needed to measure text in the form's font; it is disposed
        ' once the last width has been measured.
        Dim g As Graphics = Me.CreateGraphics()
        Dim Col0 As New DataGridTextBoxColumn
        Col0.MappingName = "№"
        Col0.HeaderText = "№"
        ' Each width is the measured width of a sample string, mostly the header padded with
        ' underscores, and the float result is rounded into the Integer Width.
        Col0.Width = g.MeasureString("123456", Me.Font).Width
        Col0.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(Col0)

        Dim Col1 As New DataGridTextBoxColumn
        Col1.MappingName = "Участък"
        Col1.HeaderText = "Участък"
        Col1.Width = g.MeasureString("_Участък_", Me.Font).Width
        Col1.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(Col1)

        Dim Col2 As New DataGridTextBoxColumn
        Col2.MappingName = "Тип"
        Col2.HeaderText = "Тип"
        Col2.Width = g.MeasureString("_Тип_", Me.Font).Width
        Col2.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(Col2)

        Dim Col3 As New DataGridTextBoxColumn
        Col3.MappingName = "От възел"
        Col3.HeaderText = "От възел"
        Col3.Width = g.MeasureString("_От възел_", Me.Font).Width
        Col3.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(Col3)

        Dim Col4 As New DataGridTextBoxColumn
        Col4.MappingName = "До възел"
        Col4.HeaderText = "До възел"
        Col4.Width = g.MeasureString("_Do възел_", Me.Font).Width
        Col4.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(Col4)

        Dim Col5 As New DataGridTextBoxColumn
        Col5.MappingName = "Дължина (м)"
        Col5.HeaderText = "Дължина (м)"
        Col5.Width = g.MeasureString("_Дължина (м)_", Me.Font).Width
        Col5.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(Col5)

        Dim Col6 As New DataGridTextBoxColumn

        Select Case formula
            Case "H"
                Col6.MappingName = "C на Хазен-Уйлямс"
                Col6.HeaderText = "C на Хазен-Уйлямс"
            Case "M"
                Col6.MappingName = "n на Манинг"
                Col6.HeaderText = "n на Манинг"
            Case "D", ""
                Col6.MappingName = "Грапавина (мм)"
                Col6.HeaderText = "Грапавина (мм)"
        End Select
        ' Width is measured from the roughness header for every formula, so the column keeps one
        ' width whichever name is shown.
        Col6.Width = g.MeasureString("_Грапавина (мм)_", Me.Font).Width
        Col6.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(Col6)

        Dim Col7 As New DataGridTextBoxColumn
        Col7.MappingName = "Дебит (л/с)"
        Col7.HeaderText = "Дебит (л/с)"
        Col7.Width = g.MeasureString("_Дебит (л/с)_", Me.Font).Width
        Col7.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(Col7)

        Dim Col8 As New DataGridTextBoxColumn
        Col8.MappingName = "Скорост (м/с)"
        Col8.HeaderText = "Скорост (м/с)"
        Col8.Width = g.MeasureString("_Скорост (м/с)_", Me.Font).Width
        Col8.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(Col8)

        Dim Col9 As New DataGridTextBoxColumn
        Col9.MappingName = "Загуба на напор (м)"
        Col9.HeaderText = "Загуба на напор (м)"
        Col9.Width = g.MeasureString("_Загуба на напор (м)_", Me.Font).Width
        Col9.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(Col9)
        g.Dispose()
        ' The style's MappingName TablaTramos must equal the bound table's name for these column
        ' styles to apply.
        DataGridView1.TableStyles.Add(TableStyle)

        ' Bind the DataGrid to the DataTable.
        DataGridView1.DataSource = myDataTable

        ' Called only after binding; the early exit at the top of the method skips both this and
        ' cu.
        rcu()
    End Sub

End Class
