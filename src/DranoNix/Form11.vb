' Shows a network's pipe sections and its diameter catalogue in two grids, and lets the user pick
' the head-loss formula. On load, two DataTables are built and filled from shared 1-based arrays,
' then bound to DataGridView1 and DataGridView2. The radio buttons write the shared formula at
' once and set HuboCambios, and any change of current cell in either grid sets it too. Button1
' checks HuboCambios before closing, while Button2 restores the formula saved at load. No shown
' handler copies edited grid values back into the arrays.
Imports System.Data

Public Class Form11
    ''' <summary>
    ''' One row per pipe section, bound to DataGridView1. Handlers reach its cells by position
    ''' (Cells(4) is "Тип", Columns(6) is the length column), so the order in which columns are
    ''' added must stay as it is.
    ''' </summary>
    Dim myDataTable As New DataTable("DatosTramos")
    ''' <summary>
    ''' One row per diameter index, bound to DataGridView2. The header of its column 2 is switched
    ''' to match the chosen formula.
    ''' </summary>
    Dim myDataTable1 As New DataTable("DatosIndices")
    Dim iprevio As Integer
    Dim ttramoprevio As Integer
    ''' <summary>
    ''' Value of formula when the form opened, restored by Button2.
    ''' </summary>
    Dim formulaprevia As String
    ''' <summary>
    ''' Builds both tables, fills them from the shared arrays, binds them and sets the formula
    ''' display. HuboCambios is cleared only at the end because binding a grid can move its current
    ''' cell, which would otherwise count as a user change.
    ''' </summary>
    Private Sub Form11_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim myDataColumn As DataColumn
        myDataColumn = New DataColumn()
        myDataColumn.DataType = Type.GetType("System.Int32")
        myDataColumn.ColumnName = "№"
        ' The fill loop below still assigns i to this column explicitly. Because both start at 1
        ' and step by 1, the stored numbers match the section indices.
        myDataColumn.AutoIncrement = True
        myDataColumn.AutoIncrementSeed = 1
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
        myDataColumn.DataType = Type.GetType("System.Int16")
        myDataColumn.ColumnName = "Тип"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False
        myDataTable.Columns.Add(myDataColumn)
        myDataColumn = New DataColumn()
        myDataColumn.DataType = Type.GetType("System.String")
        myDataColumn.ColumnName = "Описание"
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
        myDataColumn = New DataColumn()
        myDataColumn.DataType = Type.GetType("System.Int16")
        myDataColumn.ColumnName = "№ диаметър"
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
        myDataColumn.DataType = Type.GetType("System.Int16")
        myDataColumn.ColumnName = "Вътр. точки"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False
        myDataTable.Columns.Add(myDataColumn)
        Dim myDataRow As DataRow
        ' Sections run from 1 to ctramo, matching the 1-based arrays. When ctramo is 0 no row is
        ' added and the grid is empty.
        For i As Integer = 1 To ctramo
            myDataRow = myDataTable.NewRow()
            myDataRow("№") = i
            myDataRow("Участък") = tramo(i)
            ' nudos(i, 1) and nudos(i, 2) hold node indices, which nudo turns into the node names
            ' shown. For example, if nudos(3, 1) = 5, row 3 shows nudo(5).
            myDataRow("От възел") = nudo(nudos(i, 1))
            myDataRow("До възел") = nudo(nudos(i, 2))
            myDataRow("Тип") = TTRAMO(i)
            ' The description is looked up by the section type, so every TTRAMO value must be a
            ' valid index into desct.
            myDataRow("Описание") = desct(TTRAMO(i))
            myDataRow("Дължина (м)") = longi(i)
            myDataRow("№ диаметър") = indice(i)
            myDataRow("Дебит (л/с)") = qo(i)
            myDataRow("Вътр. точки") = zca(i)
            myDataTable.Rows.Add(myDataRow)
        Next i
        ' Binding creates grid columns in DataTable column order, so Columns(0) to Columns(9)
        ' below are "№" to "Вътр. точки".
        DataGridView1.DataSource = myDataTable
        DataGridView1.AutoResizeColumns()
        DataGridView1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView1.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView1.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView1.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView1.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView1.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView1.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView1.Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView1.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView1.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView1.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        ' With sorting off, grid row k keeps showing section k + 1.
        ' DataGridView1_CurrentCellChanged relies on this when it maps the row index back to a
        ' section.
        DataGridView1.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns(4).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns(5).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns(6).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns(7).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns(8).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns(9).SortMode = DataGridViewColumnSortMode.NotSortable
        myDataColumn = New DataColumn()
        ' This "№" is Int16, unlike the Int32 in the sections table, so cindice must not exceed
        ' 32767 or storing i fails.
        myDataColumn.DataType = Type.GetType("System.Int16")
        myDataColumn.ColumnName = "№"
        myDataColumn.AutoIncrement = True
        myDataColumn.AutoIncrementSeed = 1
        myDataColumn.ReadOnly = True
        myDataColumn.Unique = True
        myDataTable1.Columns.Add(myDataColumn)
        myDataColumn = New DataColumn()
        myDataColumn.DataType = Type.GetType("System.Single")
        myDataColumn.ColumnName = "Диаметър (мм)"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False
        myDataTable1.Columns.Add(myDataColumn)
        myDataColumn = New DataColumn()
        myDataColumn.DataType = Type.GetType("System.Single")
        myDataColumn.ColumnName = "Коефицент/Грапавина"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False
        myDataTable1.Columns.Add(myDataColumn)
        myDataColumn = New DataColumn()
        myDataColumn.DataType = Type.GetType("System.Single")
        myDataColumn.ColumnName = "Вълнова скорост (м/s)"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False
        myDataTable1.Columns.Add(myDataColumn)
        ' One row per catalogue index, 1 to cindice, taken from the 1-based arrays dia, cc and a.
        For i As Integer = 1 To cindice
            myDataRow = myDataTable1.NewRow()
            myDataRow("№") = i
            myDataRow("Диаметър (мм)") = dia(i)
            myDataRow("Коефицент/Грапавина") = cc(i)
            myDataRow("Вълнова скорост (м/s)") = a(i)
            myDataTable1.Rows.Add(myDataRow)
        Next
        DataGridView2.DataSource = myDataTable1
        ' Column 2 of the catalogue holds the coefficient or roughness; its header follows the
        ' chosen formula: n for Manning, roughness in mm for Darcy-Weisbach, C for Hazen-Williams.
        ' The formula in use is shown (any other than "H" or "M" is Darcy-Weisbach, as in
        ' PerdidaTramo) and kept for Cancel. Setting Checked in code raises no Click event, so
        ' formula keeps its current value.
        formulaprevia = formula
        Select Case formula
            Case "H"
                DataGridView2.Columns(2).HeaderText = "C"
                RadioButton3.Checked = True
            Case "M"
                DataGridView2.Columns(2).HeaderText = "n"
                RadioButton1.Checked = True
            Case Else
                DataGridView2.Columns(2).HeaderText = "Грапавина(mm)"
                RadioButton2.Checked = True
        End Select
        ' Resizing comes after the header text is chosen, since column 2's width depends on
        ' whether it reads "C", "n" or the longer roughness label.
        DataGridView2.AutoResizeColumns()
        DataGridView2.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView2.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView2.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView2.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView2.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView2.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView2.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView2.Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView2.Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable
        ' Fill mode then stretches both grids across the form, overriding the widths set by
        ' AutoResizeColumns.
        DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        DataGridView2.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        ' From here on, only user actions set HuboCambios.
        HuboCambios = False
        Me.AutoSize = True
        Me.Show()
    End Sub

    ''' <summary>
    ''' Button1 closes the form. If anything was recorded in HuboCambios, it first shows a message
    ''' that pipe-data changes are not accepted. A radio click or just moving the current cell in
    ''' either grid is enough to trigger this.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If HuboCambios = True Then
            ShowMsg("Тази безплатна демонстративна версия на ИМХУАСГ не включва промяна на входните данни за тръбите." & vbCrLf &
                   "Направените промени в данните за тръбите не се приемат" & vbCrLf &
                   "(може обаче да се правят промени в данните за възлите)." & vbCrLf & vbCrLf &
                   "За придобиване на пълната платена версия можете да се обърнете към:" & vbCrLf & vbCrLf &
                   "проф. д-р. инж. Иван П. Примеров, i.primerov@mail.example" & vbCrLf &
                   "или" & vbCrLf &
                   "доц. д-р. инж. Петър С. Образцов, p.obraztsov@mail.example" & vbCrLf & vbCrLf &
                   "Примерен хидротехнически институт, Примерград", ShowMsgImage.Critical, "Информация")
            ' After the message, formula is forced to "M" whatever was chosen. For example,
            ' opening with "H", clicking RadioButton3 and pressing Button1 leaves formula = "M".
            formula = "M"
        End If
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Cancel puts back the formula the form opened with, so a formula chosen with a radio
        ' button is dropped.
        formula = formulaprevia
        Me.Close()
    End Sub

    Private Sub RadioButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.Click
        ' formula is set at the click itself, before OK or Cancel is pressed; Cancel puts it back.
        formula = "M"
        DataGridView2.Columns(2).HeaderText = "n"
        DataGridView2.AutoResizeColumns()
        ' Checked is set again here so the clicked button is shown as selected, together with the
        ' new header.
        RadioButton1.Checked = True
        HuboCambios = True
    End Sub

    Private Sub RadioButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.Click
        ' Selects Darcy-Weisbach. Column 2 then holds a roughness in mm.
        formula = "D"
        DataGridView2.Columns(2).HeaderText = "Грапавина(mm)"
        DataGridView2.AutoResizeColumns()
        RadioButton2.Checked = True
        HuboCambios = True
    End Sub

    Private Sub RadioButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.Click
        ' Selects Hazen-Williams. Column 2 then holds the coefficient C.
        formula = "H"
        DataGridView2.Columns(2).HeaderText = "C"
        DataGridView2.AutoResizeColumns()
        RadioButton3.Checked = True
        HuboCambios = True
    End Sub

    ''' <summary>
    ''' Runs whenever the current cell of the sections grid moves, including when the move comes
    ''' from the user's clicks.
    ''' </summary>
    Private Sub DataGridView1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.CurrentCellChanged
        ' CurrentCellAddress.Y is -1 when there is no current cell, which makes iactua 0 and ends
        ' the handler. Otherwise iactua is the 1-based section number.
        Dim iactua As Short = DataGridView1.CurrentCellAddress.Y + 1
        If iactua <= 0 Then Exit Sub
        ' Reads the type in the "Тип" cell of the newly current row only to show its description:
        ' TTRAMO is not written, as OK takes no pipe change. An empty cell counts as no type.
        Dim ttipo As Integer = If(IsDBNull(DataGridView1.Rows(iactua - 1).Cells(4).Value), -1, DataGridView1.Rows(iactua - 1).Cells(4).Value)
        ' Only types 0 to 7 refresh the description and relabel column 6, the length column. Other
        ' values, including -1 for an empty cell, leave both unchanged.
        Select Case ttipo
            Case 0
                ' The description cell is unlocked for the write and locked again, so the user
                ' cannot type a description of their own.
                DataGridView1.Rows(iactua - 1).Cells("Описание").ReadOnly = False
                DataGridView1.Rows(iactua - 1).Cells("Описание").Value = desct(ttipo)
                DataGridView1.Rows(iactua - 1).Cells("Описание").ReadOnly = True
                DataGridView1.Columns(6).HeaderText = "Дължина (м)"
            Case 1
                DataGridView1.Rows(iactua - 1).Cells("Описание").ReadOnly = False
                DataGridView1.Rows(iactua - 1).Cells("Описание").Value = desct(ttipo)
                DataGridView1.Rows(iactua - 1).Cells("Описание").ReadOnly = True
                ' For type 1 the column 6 value is labelled as a diameter number for reverse flow
                ' instead of a length.
                DataGridView1.Columns(6).HeaderText = "№ на диаметър обратно течение"
            Case 2 To 7
                DataGridView1.Rows(iactua - 1).Cells("Описание").ReadOnly = False
                DataGridView1.Rows(iactua - 1).Cells("Описание").Value = desct(ttipo)
                DataGridView1.Rows(iactua - 1).Cells("Описание").ReadOnly = True
                ' For types 2 to 7 the column 6 header is left blank.
                DataGridView1.Columns(6).HeaderText = ""
        End Select
        DataGridView2.AutoResizeColumns()
        ' Merely moving within the sections grid counts as a change, so Button1 will then show its
        ' message.
        HuboCambios = True
    End Sub

    ''' <summary>
    ''' Shows a fixed explanation of the section type codes used in the "Тип" column.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ShowMsg("Тип 0: ТРЪБОПРОВОД: Представя тръбопровод или тръбопроводен участък, и е най-използваният." & vbCrLf &
                "Тип 1: КОНЦЕНТРИРАНА ЗАГУБА НА НАПОР: представя някакво местно хидравлично съпротивление характеризирано чрез коеф. К" & vbCrLf &
                "Тип 2: ОБРАТНА КЛАПА: Разположена по трасето на тръбопровода, може да се използва като противоударно средство, в случаите където условията на терена позволяват" & vbCrLf &
                "Тип 3: ЗАТВОРЕН УЧАСТЪК: В сключени мрежи елиминира този участък. В разклонени мрежи изключва една част от мрежата, в която по този начин не се разпространява хидравличния удар" & vbCrLf &
                "Тип 4: ВЪТРЕШНА ПОМПА: Първия възел на такъв участък трябва да бъде тип 32, и втория обикновенно е тип 0. Използва се когато смукателната тръба е доста дълга, или за да представи междинна помпа в тръбопровода (т. нар. на английски booster pump)",
                ShowMsgImage.Info, "ТИПОВЕ УЧАСТЪЦИ")
    End Sub

    Private Sub DataGridView2_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView2.CurrentCellChanged
        ' Moving the current cell in the catalogue grid also counts as a change.
        HuboCambios = True
    End Sub

End Class
