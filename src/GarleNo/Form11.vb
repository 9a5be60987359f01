''' <summary>
''' Shows the shared pipe-section arrays and the diameter table in two editable grids, checks the
''' edits and writes them back into the same shared arrays. Load copies the 1-based arrays (tramo,
''' nudos, TTRAMO, longi, indice, dia, cc) into two DataTables bound to DataGridView1 and
''' DataGridView2. Button1 checks both tables, turns the typed node names back into indexes in nudo,
''' and writes the values back before closing. The radio buttons and the current-cell handler change
''' formula, TTRAMO and the header texts right away. Every path that changes data sets HuboCambios
''' to True and SimulacionYa to False.
''' </summary>
Public Class Form11
    ''' <summary>
    ''' Backs DataGridView1 with one row per section; row x-1 holds array index x, so each read and
    ''' write goes through x - 1.
    ''' </summary>
    Private myDataTable As DataTable = New DataTable("DatosTramos")
    ''' <summary>
    ''' Backs DataGridView2 with one row per diameter entry, using the same 1-based index to 0-based
    ''' row mapping as the section table.
    ''' </summary>
    Private myDataTable1 As DataTable = New DataTable("DatosIndices")

    ''' <summary>
    ''' Builds the columns of both tables in a fixed order, because later code reaches them by
    ''' position: Columns(4) is "Тип", 5 is "Описание", 6 is "Дължина (м)" and 7 is "№ диаметър".
    ''' </summary>
    Private Sub Form11_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Configuramos la rejilla
        ' Añadimos las columnas
        Dim myDataColumn As DataColumn = New DataColumn
        Dim myDataRow As DataRow

        ' The first column takes the row number and is read-only and unique, so the user cannot
        ' renumber sections in the grid.
        myDataColumn.DataType = System.Type.GetType("System.Int32")
        myDataColumn.ColumnName = "№"
        myDataColumn.AutoIncrement = True
        myDataColumn.AutoIncrementSeed = 1
        myDataColumn.ReadOnly = True
        myDataColumn.Unique = True

        ' Añadimos la columna al objeto DataTable
        myDataTable.Columns.Add(myDataColumn)

        myDataColumn = New DataColumn
        myDataColumn.DataType = System.Type.GetType("System.String")
        myDataColumn.ColumnName = "Участък"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False

        ' Añadimos la columna al objeto DataTable
        myDataTable.Columns.Add(myDataColumn)

        myDataColumn = New DataColumn
        myDataColumn.DataType = System.Type.GetType("System.String")
        myDataColumn.ColumnName = "От възел"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False

        ' Añadimos la columna al objeto DataTable
        myDataTable.Columns.Add(myDataColumn)

        myDataColumn = New DataColumn
        myDataColumn.DataType = System.Type.GetType("System.String")
        myDataColumn.ColumnName = "До възел"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False

        ' Añadimos la columna al objeto DataTable
        myDataTable.Columns.Add(myDataColumn)

        ' Creamos la columna tipo
        myDataColumn = New DataColumn
        ' An Int16 is used for the type code; TTRAMO later reads it back directly from this
        ' column.
        myDataColumn.DataType = System.Type.GetType("System.Int16")
        myDataColumn.ColumnName = "Тип"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False

        ' Añadimos la columna al objeto DataTable
        myDataTable.Columns.Add(myDataColumn)

        myDataColumn = New DataColumn
        myDataColumn.DataType = System.Type.GetType("System.String")
        myDataColumn.ColumnName = "Описание"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False

        ' Añadimos la columna al objeto DataTable
        myDataTable.Columns.Add(myDataColumn)

        ' Creamos la columna longitud
        myDataColumn = New DataColumn
        ' Lengths are held as Single in the grid and converted with Convert.ToDecimal when Button1
        ' stores them.
        myDataColumn.DataType = System.Type.GetType("System.Single")
        myDataColumn.ColumnName = "Дължина (м)"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False

        ' Añadimos la columna al objeto DataTable
        myDataTable.Columns.Add(myDataColumn)

        ' Creamos la columna  indice
        myDataColumn = New DataColumn
        ' This column holds the row number of the diameter table; Button1 rejects zero or negative
        ' values here.
        myDataColumn.DataType = System.Type.GetType("System.Int16")
        myDataColumn.ColumnName = "№ диаметър"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False

        ' Añadimos la columna al objeto DataTable
        myDataTable.Columns.Add(myDataColumn)
        ' 
        ' Ya tenemos la estructura de la columna. Ahora vamos
        ' a añadir datos a esa estructura.
        ' 
        For x = 1 To ctramo
            ' The "№" value is set explicitly to x, so the row number always matches the array
            ' index it came from.
            myDataRow = myDataTable.NewRow()
            myDataRow("№") = x
            myDataRow("Участък") = tramo(x)
            ' The two node indexes stored in nudos are shown as names from nudo; Button1 reverses
            ' this by looking the names up again.
            myDataRow("От възел") = nudo(nudos(x, 1))
            myDataRow("До възел") = nudo(nudos(x, 2))
            myDataRow("Тип") = TTRAMO(x)
            ' The description is not stored per section: it is taken from desct by type code, so
            ' type 0 shows desct(0).
            myDataRow("Описание") = desct(TTRAMO(x))
            myDataRow("Дължина (м)") = longi(x)
            myDataRow("№ диаметър") = indice(x)
            ' Añadimos el objeto DataRow al objeto
            ' DataTable que se ha ido creando
            myDataTable.Rows.Add(myDataRow)
        Next
        ' Binding the table makes the grid create one column per DataColumn, in the order they
        ' were added above.
        DataGridView1.DataSource = myDataTable
        DataGridView1.AutoResizeColumns()
        ' All eight columns and the headers are right-aligned one index at a time, so any column
        ' added to the table also needs a line here.
        DataGridView1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView1.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView1.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView1.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView1.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView1.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView1.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView1.Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView1.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        ' Sorting is turned off because the row order has to match the array order when Button1
        ' copies rows back by position.
        DataGridView1.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns(4).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns(5).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns(6).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns(7).SortMode = DataGridViewColumnSortMode.NotSortable

        ' Creamos la columna № para la tabla de indices.
        myDataColumn = New DataColumn
        ' The diameter table numbers its rows the same way, and "№ диаметър" in the section grid
        ' refers to this number.
        myDataColumn.DataType = System.Type.GetType("System.Int16")
        myDataColumn.ColumnName = "№"
        myDataColumn.AutoIncrement = True
        myDataColumn.AutoIncrementSeed = 1
        myDataColumn.ReadOnly = True
        myDataColumn.Unique = True
        ' Añadimos la columna al objeto DataTable
        myDataTable1.Columns.Add(myDataColumn)
        ' Creamos la columna diámetro (real/nominal) para la tabla de indices.
        myDataColumn = New DataColumn
        myDataColumn.DataType = System.Type.GetType("System.Single")
        myDataColumn.ColumnName = "Диаметър (мм)"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False
        ' Añadimos la columna al objeto DataTable
        myDataTable1.Columns.Add(myDataColumn)
        ' Creamos la columna C para la tabla de indices.
        myDataColumn = New DataColumn
        myDataColumn.DataType = System.Type.GetType("System.Single")
        myDataColumn.ColumnName = "Коефицент/Грапавина"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False
        ' Añadimos la columna al objeto DataTable
        myDataTable1.Columns.Add(myDataColumn)
        ' Fills rows 1 to cindice; Button1 also reads back exactly cindice rows, since cindice is
        ' not refreshed from the table.
        For x = 1 To cindice
            myDataRow = myDataTable1.NewRow()
            myDataRow("№") = x
            myDataRow("Диаметър (мм)") = dia(x)
            myDataRow("Коефицент/Грапавина") = cc(x)
            myDataTable1.Rows.Add(myDataRow)
        Next

        ' Column 2 gets its header from formula, and the matching radio button is checked so the
        ' two stay in step.
        DataGridView2.DataSource = myDataTable1
        ' For example, formula = "M" labels the column "   n   " and checks RadioButton1; any
        ' value other than "H" or "M" falls into the roughness case.
        Select Case formula
            Case "H" : DataGridView2.Columns(2).HeaderText = "   C   " ' Hazen-Williams
                RadioButton3.Checked = True

            Case "M" : DataGridView2.Columns(2).HeaderText = "   n   "   ' Manning
                RadioButton1.Checked = True
            Case Else : DataGridView2.Columns(2).HeaderText = "Грапавина(mm)" 'Darcy-Weisbach y Coolebrook-White
                RadioButton2.Checked = True
        End Select

        ' Resizing happens after the header text is set, so the width fits the chosen label.
        DataGridView2.AutoResizeColumns()
        DataGridView2.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView2.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView2.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView2.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView2.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView2.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView2.Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
        Me.AutoSize = True
        Me.Show()
    End Sub

    ''' <summary>
    ''' Checks both tables first and writes back only when the section table passes. Any failed
    ''' check shows a message and leaves the form open.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim desde, hasta As String, ksl As Integer, x, xx As Integer, ii As Integer
        ' ctramo is taken from the grid's row count, so rows the user added are included in both
        ' the check and the write-back.
        ctramo = myDataTable.Rows.Count
        ksl = 0
        For x = 1 To ctramo
            ' Each missing mandatory cell adds one to ksl. For example, a row with an empty
            ' "Участък" and "№ диаметър" = 0 adds 2. Only "Участък" is tested for DBNull alone;
            ' the node names must also be non-blank after Trim.
            If IsDBNull(myDataTable.Rows(x - 1).Item("Участък")) Then ksl = ksl + 1
            If (IsDBNull(myDataTable.Rows(x - 1).Item("От възел")) OrElse Trim(myDataTable.Rows(x - 1).Item("От възел")) = "") Then ksl = ksl + 1
            If (IsDBNull(myDataTable.Rows(x - 1).Item("До възел")) OrElse Trim(myDataTable.Rows(x - 1).Item("До възел")) = "") Then ksl = ksl + 1
            If IsDBNull(myDataTable.Rows(x - 1).Item("Тип")) Then ksl = ksl + 1
            If IsDBNull(myDataTable.Rows(x - 1).Item("Дължина (м)")) Then ksl = ksl + 1
            ' A DBNull diameter number is caught first, so the <= 0 comparison is never made on a
            ' null value.
            If IsDBNull(myDataTable.Rows(x - 1).Item("№ диаметър")) Then
                ksl = ksl + 1
            ElseIf myDataTable.Rows(x - 1).Item("№ диаметър") <= 0 Then
                ksl = ksl + 1
            End If
        Next
        ' The count of missing cells is reported as one total, not per row; nothing is written
        ' while ksl > 0.
        If (ksl > 0) Then
            ShowMsg("Не са попълнени " & Str(ksl) & " задължителни полета в данните за участъците.", "", ShowMsgImage.Critical, "Грешка")
        Else

            ' Writes back the section arrays row by row in grid order; row x-1 goes to index x.
            For x = 1 To ctramo
                tramo(x) = myDataTable.Rows(x - 1).Item("Участък")
                desde = myDataTable.Rows(x - 1).Item("От възел")
                hasta = myDataTable.Rows(x - 1).Item("До възел")
                ' Linear search over nudo with both sides trimmed, and the first match wins. For
                ' example, with nudo = {"A","B","C"} and desde = "B ", xx stops at 2 and
                ' nudos(x,1) = 2.
                For xx = 1 To cnudo
                    If Trim(desde) = Trim(nudo(xx)) Then
                        nudos(x, 1) = xx
                        Exit For
                    End If
                Next
                ' When no name matches, the For ends with xx = cnudo + 1, which is how the miss is
                ' detected. The message is shown and OK stops there: the form stays open and no
                ' change is recorded, as when the diameter table fails below.
                If (xx = cnudo + 1) Then ShowMsg("В списъка на възли няма възел " & desde & " (вж. участък " & tramo(x) & ")", "", ShowMsgImage.Critical, "Грешка") : Exit Sub
                ' Same search for the end node; a miss is detected by xx = cnudo + 1, as for the
                ' start node.
                For xx = 1 To cnudo
                    If Trim(hasta) = Trim(nudo(xx)) Then
                        nudos(x, 2) = xx
                        Exit For
                    End If
                Next
                If (xx = cnudo + 1) Then ShowMsg("В списъка на възли няма възел " & hasta & " (вж. участък " & tramo(x) & ")", "", ShowMsgImage.Critical, "Грешка") : Exit Sub
                ' The type is copied from the grid again here, even though the current-cell
                ' handler may already have set TTRAMO for that row.
                TTRAMO(x) = myDataTable.Rows(x - 1).Item("Тип")
                ' Convert.ToDecimal and Convert.ToInt32 turn the grid's Single and Int16 values
                ' into the types the arrays receive.
                longi(x) = Convert.ToDecimal(myDataTable.Rows(x - 1).Item("Дължина (м)"))
                indice(x) = Convert.ToInt32(myDataTable.Rows(x - 1).Item("№ диаметър"))
            Next

            ' The diameter table is checked only after the section arrays have already been
            ' written.
            ksl = 0
            For ii = 1 To cindice
                ' A diameter or coefficient of 0 counts as missing, just like an empty cell, so
                ' each of the cindice rows can add up to 2.
                If (IsDBNull(myDataTable1.Rows(ii - 1).Item("Диаметър (мм)")) OrElse myDataTable1.Rows(ii - 1).Item("Диаметър (мм)") = 0) Then ksl = ksl + 1
                If (IsDBNull(myDataTable1.Rows(ii - 1).Item("Коефицент/Грапавина")) OrElse myDataTable1.Rows(ii - 1).Item("Коефицент/Грапавина") = 0) Then ksl = ksl + 1
            Next
            If (ksl > 0) Then
                ShowMsg("Не са попълнени " & Str(ksl) & " задължителни полета в данните за диаметрите.", "", ShowMsgImage.Critical, "Грешка")
            Else

                ' dia and cc are filled by position from rows 0 to cindice-1, in the same order as
                ' the "№" column.
                For ii = 1 To cindice
                    dia(ii) = Convert.ToDecimal(myDataTable1.Rows(ii - 1).Item("Диаметър (мм)"))
                    cc(ii) = Convert.ToDecimal(myDataTable1.Rows(ii - 1).Item("Коефицент/Грапавина"))
                Next


                ' The flags are set only once both tables pass; then the form closes.
                HuboCambios = True
                SimulacionYa = False
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closes without copying the grids back. Changes already made by the radio buttons or by the
    ''' current-cell handler stay in formula, TTRAMO and the flags.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Sets formula at once, without waiting for Button1, relabels the coefficient column and marks
    ''' the data as changed.
    ''' </summary>
    Private Sub RadioButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.Click
        formula = "M"
        DataGridView2.Columns(2).HeaderText = "   n   " ' Manning
        DataGridView2.AutoResizeColumns()
        RadioButton1.Checked = True
        HuboCambios = True
        SimulacionYa = False
    End Sub

    ''' <summary>
    ''' Sets formula to "D", which Load and the current-cell handler treat as the roughness case,
    ''' like any value other than "H" or "M".
    ''' </summary>
    Private Sub RadioButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.Click
        formula = "D"
        DataGridView2.Columns(2).HeaderText = "Грапавина(mm)" 'Darcy-Weisbach y Coolebrook-White
        DataGridView2.AutoResizeColumns()
        RadioButton2.Checked = True
        HuboCambios = True
        SimulacionYa = False
    End Sub

    ''' <summary>
    ''' Sets formula to "H" and labels the coefficient column for that case.
    ''' </summary>
    Private Sub RadioButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.Click
        formula = "H"
        DataGridView2.Columns(2).HeaderText = "  C  " ' Hazen-Williams
        DataGridView2.AutoResizeColumns()
        RadioButton3.Checked = True
        HuboCambios = True
        SimulacionYa = False
    End Sub

    ''' <summary>
    ''' Takes the type code of the row the cursor is on, stores it in TTRAMO at once, refills that
    ''' row's description and relabels the length, diameter-number and coefficient headers to match
    ''' that type.
    ''' </summary>
    Private Sub DataGridView1_CurrentCellChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGridView1.CurrentCellChanged
        Dim x As Short
        ' Grid row Y becomes array index Y+1; with no current cell Y is -1, so x is 0 and the type
        ' handling below is skipped. For example, Y = 2 gives x = 3, read from Rows(2).
        x = DataGridView1.CurrentCellAddress.Y + 1
        If (x = -1) Then x = 0
        If (x > 0) Then
            ' Cells(4) is the "Тип" column, so TTRAMO(x) follows whatever the user has typed
            ' there.
            TTRAMO(x) = DataGridView1.Rows(x - 1).Cells(4).Value
            ' The headers are shared by all rows, so they describe only the row that is current.
            Select Case TTRAMO(x)
                Case 0
                    ' The description cell is unlocked, filled from desct and locked again, so the
                    ' code can write it but the user cannot type in it.
                    DataGridView1.Rows(x - 1).Cells("Описание").ReadOnly = False
                    DataGridView1.Rows(x - 1).Cells("Описание").Value = desct(TTRAMO(x))
                    DataGridView1.Rows(x - 1).Cells("Описание").ReadOnly = True
                    DataGridView1.Columns(6).HeaderText = "Дължина (м)"
                    DataGridView1.Columns(7).HeaderText = "№ диаметър"
                    ' For type 0 the coefficient header goes back to the formula label, but only
                    ' when DataGridView2 has a current cell.
                    If (DataGridView2.CurrentCellAddress.Y <> -1) Then
                        Select Case formula
                            Case "H" : DataGridView2.Columns(2).HeaderText = "   C   " ' Hazen-Williams
                                RadioButton3.Checked = True
                            Case "M" : DataGridView2.Columns(2).HeaderText = "   n   "   ' Manning
                                RadioButton1.Checked = True
                            Case Else : DataGridView2.Columns(2).HeaderText = "Грапавина(mm)" 'Darcy-Weisbach y Coolebrook-White
                                RadioButton2.Checked = True
                        End Select
                    End If
                ' Types 1 and 2 blank the length header and relabel the coefficient column "Коеф.
                ' К".
                Case 1, 2
                    DataGridView1.Rows(x - 1).Cells("Описание").ReadOnly = False
                    DataGridView1.Rows(x - 1).Cells("Описание").Value = desct(TTRAMO(x))
                    DataGridView1.Rows(x - 1).Cells("Описание").ReadOnly = True
                    DataGridView1.Columns(6).HeaderText = ""
                    DataGridView1.Columns(7).HeaderText = "№ диаметър"
                    DataGridView2.Columns(2).HeaderText = "Коеф. К"
                ' Types 3 and 4 blank the length, diameter-number and coefficient headers.
                Case 3, 4
                    DataGridView1.Rows(x - 1).Cells("Описание").ReadOnly = False
                    DataGridView1.Rows(x - 1).Cells("Описание").Value = desct(TTRAMO(x))
                    DataGridView1.Rows(x - 1).Cells("Описание").ReadOnly = True
                    DataGridView1.Columns(6).HeaderText = ""
                    DataGridView1.Columns(7).HeaderText = ""
                    DataGridView2.Columns(2).HeaderText = ""
                ' For types 5 and 6, the length column is labelled as a target pressure, which
                ' matches the help text in Button4.
                Case 5, 6
                    DataGridView1.Rows(x - 1).Cells("Описание").ReadOnly = False
                    DataGridView1.Rows(x - 1).Cells("Описание").Value = desct(TTRAMO(x))
                    DataGridView1.Rows(x - 1).Cells("Описание").ReadOnly = True
                    DataGridView1.Columns(6).HeaderText = "Целево налягане (м)"
                    DataGridView1.Columns(7).HeaderText = "№ диаметър"
                    DataGridView2.Columns(2).HeaderText = "Коеф. К"
                ' For type 7, the diameter-number column is labelled as a node number and the
                ' coefficient header is blanked.
                Case 7
                    DataGridView1.Rows(x - 1).Cells("Описание").ReadOnly = False
                    DataGridView1.Rows(x - 1).Cells("Описание").Value = desct(TTRAMO(x))
                    DataGridView1.Rows(x - 1).Cells("Описание").ReadOnly = True
                    DataGridView1.Columns(6).HeaderText = "Целево налягане (м)"
                    DataGridView1.Columns(7).HeaderText = "№ на възела"
                    DataGridView2.Columns(2).HeaderText = ""
                ' A code outside 0 to 7 only beeps; the value is still stored in TTRAMO(x) and the
                ' headers are not changed.
                Case Else : Beep()
            End Select

        End If

        ' Both grids switch to Fill mode after each cell change, so the relabelled columns share
        ' the width.
        DataGridView2.AutoResizeColumns()
        DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        DataGridView2.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        ' Every move of the current cell sets these flags, not only a real edit.
        HuboCambios = True
        SimulacionYa = False
    End Sub

    ''' <summary>
    ''' Builds one help text with a paragraph for each type code 0 to 7, the same codes handled by
    ''' the current-cell handler. The lines are joined with vbCrLf.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim S As String = "Тип 0: ТРЪБОПРОВОД: Представя тръбопровод или тръбопроводен участък, и е най-използваният." & vbCrLf
        S = S & "Тип 1: КОНЦЕНТРИРАНА ЗАГУБА НА НАПОР: представя някакво местно хидравлично съпротивление характеризирано чрез коеф. К" & vbCrLf
        S = S & "Тип 2: ОБРАТНА КЛАПА: Разположена по трасето на тръбопровода, може да се използва като противоударно средство, в случаите където условията на терена позволяват" & vbCrLf
        S = S & "Тип 3: ЗАТВОРЕН УЧАСТЪК: В сключени мрежи елиминира този участък. В разклонени мрежи изключва една част от мрежата." & vbCrLf
        S = S & "Тип 4: ВЪТРЕШНА ПОМПА: Първия възел на такъв участък трябва да бъде тип 32, и втория обикновенно е тип 0. Използва се когато смукателната тръба е доста дълга, или за да представи междинна помпа в тръбопровода (т. нар. на английски booster pump)" & vbCrLf
        S = S & "Тип 5: РЕДУЦИР ВЕНТИЛ: В полето за дължина на участъка (м) трябва да се даде целевото наляагане, също в м." & vbCrLf & _
                     "       В полетата за диаметър и коеф. К, диаметъра на вентила и К за напълно отворен вентил." & vbCrLf
        S = S & "Тип 6: ПОДДЪРЖАЩ НАЛЯГАНЕТО ВЕНТИЛ:" & vbCrLf & _
                     "       В полето за дължина на участъка (м) трябва да се даде целевото налягане, също в м," & vbCrLf & _
                     "       а полетата за диаметър и коеф. К, диаметъра на вентила и К за  вентила напълно отворен." & vbCrLf
        S = S & "Тип 7: РЕГУЛИРАЩ ВЕНТИЛ (резултатите ще покажат puede дали трябва да бъде РЕДУЦИР или ПОДДЪРЖАЩ НАЛЯГАНЕТО ВЕНТИЛ:)." & vbCrLf & _
                     "       В полето за дължина на участъка (м) трябва да се даде целевото налягане, в определен възел." & vbCrLf & _
                     "       а полето за № на диаметъра поредния номер на този възел."
        ' Shows the help text as an information message and changes no data.
        ShowMsg(S, "", ShowMsgImage.Info, "ТИПОВЕ УЧАСТЪЦИ")
    End Sub
End Class
