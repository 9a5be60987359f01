''' <summary>
''' Edits the network's nodes in three grids: DataGridView1 lists each node's name, type code and
''' elevation from the shared arrays, DataGridView2 shows the selected node's type-specific values
''' as label and value rows, and DataGridView3 holds a pump's flow, head and efficiency points.
''' Selecting a node calls PorTipoDeNodo, which maps each shown row to an offset in the node's block
''' of ee through cden and nfe. Leaving DataGridView2 or DataGridView3 writes values straight back
''' into ee. A type typed into DataGridView1 takes effect when the current cell moves, through
''' CambiarTipoDeNodo, which can resize the block and shift the later offsets in ijoe. OK copies
''' names, elevations and types back.
''' </summary>
Public Class Form9

    ''' <summary>
    ''' Bound to DataGridView1 in Form9_Load: one row per node, in node order, with the number,
    ''' name, type, read-only description and elevation; every handler that reads it takes row i - 1
    ''' as node i.
    ''' </summary>
    Private myDataTable As New DataTable("TablaNodos")
    Private myDataTable1 As New DataTable("DatosEspecificos")
    ''' <summary>
    ''' Pump curve points for the selected node, in three Single columns: flow (l/s), head (m) and
    ''' efficiency (%). PorTipoDeNodo fills it from ee, DataGridView3_Leave refills it from the
    ''' grid, and both Leave handlers copy it back into ee.
    ''' </summary>
    Private myDataTable2 As New DataTable("CurvaDeBomba")

    Private n As Int16
    ''' <summary>
    ''' Number of rows DataGridView2 shows for each type code 0 to 48, set again on every
    ''' PorTipoDeNodo call; codes it never sets stay 0 and show no rows.
    ''' </summary>
    Private cden(48) As Int16
    ''' <summary>
    ''' nfe(t, r) is the offset, counted from ijoe(node), of the ee value shown in DataGridView2 row
    ''' r - 1 for type t. Example: nfe(17, 7) is 68, so grid row 6 of a type 17 node shows
    ''' ee(ijoe(node) + 68).
    ''' </summary>
    Private nfe(48, 16) As Int16
    ''' <summary>
    ''' Node number (1-based) and column of the DataGridView1 cell held before the current move;
    ''' DataGridView1_CurrentCellChanged uses them to apply a type typed into the column 2 cell
    ''' being left.
    ''' </summary>
    Private iprevio As Integer
    Private jprevio As Integer
    ''' <summary>
    ''' Type of the node when its row was entered. A change is detected against this value rather
    ''' than against tnudo, because the same handler overwrites tnudo before comparing.
    ''' </summary>
    Private tnudoprevio As Integer

    ''' <summary>
    ''' OK: checks that every row has a name, a type and an elevation, then copies each row back
    ''' into nudo, zn and tnudo and closes. With any blank cell the form stays open with an alert
    ''' and nothing is copied.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Dim i As Integer
        Dim j As Int16
        Dim nr As Int16
        Dim err As Integer
        Dim rows1() As DataRow
        Dim rowA As DataRow

        ' Row k - 1 of this result is taken as node k below, so it needs at least cnudo current
        ' rows, in the order Form9_Load added them.
        rows1 = myDataTable.Select(Nothing, Nothing, DataViewRowState.CurrentRows)

        ' All four keep their old values, so a refused OK loses no name or elevation, and
        ' CambiarTipoDeNodo reads the old type and the offsets. ijoe holds cnudo + 1
        ' entries, so ijoe(cnudo + 1) marks the end of ee.
        ReDim Preserve nudo(cnudo)
        ReDim Preserve tnudo(cnudo)
        ReDim Preserve zn(cnudo)
        ReDim Preserve ijoe(cnudo + 1)

        ' err counts blank cells over all rows, at most three per row: the name (column 1, DBNull
        ' or empty), the type (column 2) and the elevation (column 4). The description in column 3
        ' is not checked, because it is read-only and filled from descn.
        err = 0
        For i = 1 To cnudo
            rowA = rows1(i - 1)
            If IsDBNull(rowA(1)) OrElse rowA(1) = "" Then err += 1
            If IsDBNull(rowA(2)) Then err += 1
            If IsDBNull(rowA(4)) Then err += 1
        Next i

        If err = 0 Then

            For i = 1 To cnudo

                rowA = rows1(i - 1)
                ' Name and elevation are copied for every node, whatever the type cell holds; only
                ' the type is filtered by the Select Case below.
                nudo(i) = rowA(1)
                zn(i) = rowA(4)

                ' Accepted codes replace tnudo(i). Codes 28 to 31, 33, 36 to 39 and anything above
                ' 48 or below 0 fall into empty cases, so tnudo(i) keeps its old type while the
                ' grid still shows the typed number. Unlike DataGridView1_CurrentCellChanged, this
                ' list also accepts 41 to 47.
                Select Case rowA(2)
                    Case 0 To 27, 32, 34, 35, 40 To 48
                        ' Every accepted type gets its storage rebuilt here, for a type typed just
                        ' before OK that DataGridView1_CurrentCellChanged has not applied.
                        nr = tnudo(i)
                        tnudo(i) = rowA(2)
                        j = tnudo(i)
                        ' Example: tnudo(3) is 13 and row 2 now reads 14, so nr = 13, j = 14 and
                        ' CambiarTipoDeNodo(3, 13, 14) rebuilds node 3's fields. If
                        ' DataGridView1_CurrentCellChanged already applied the type, nr equals j
                        ' and nothing more is done.
                        If j <> nr Then
                            CambiarTipoDeNodo(i, nr, j)
                        End If

                    Case 28 To 31, 33

                    Case 36 To 39

                    Case Is > 48

                    Case Is < 0

                End Select
                ' Set for every node once the check passes, whether or not any value differs.
                HuboCambios = True
            Next

            Me.Close()

        Else
            ' The alert says that fields are still blank and asks for all of them to be filled.
            ' Names, elevations and types in the arrays are left as they were, and the form stays
            ' open.
            ShowMsg("Остават непопълнени полета." & vbLf & vbCr _
                    & "Попълнете всички полета", ShowMsgImage.Alert, _
                    "Грешка")
        End If

    End Sub

    ''' <summary>
    ''' Builds the node table and the empty curve table, sets up DataGridView2's two columns, shows
    ''' node 1's values, binds DataGridView1 and records node 1 as the starting previous cell.
    ''' </summary>
    Private Sub Form9_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        Dim i As Int16
        Dim c3, c4, c5 As DataColumn
        Dim rowSpace As DataRow
        Dim column As DataColumn

        ' Column 0 is a read-only, unique, auto-increment number; the loop below still sets it to
        ' i, so it shows the 1-based node number.
        column = New DataColumn
        column.DataType = Type.GetType("System.Int32")
        column.ColumnName = "№"
        column.AutoIncrement = True
        column.ReadOnly = True
        column.Unique = True
        myDataTable.Columns.Add(column)

        column = New DataColumn
        column.DataType = Type.GetType("System.String")
        column.ColumnName = "Възел"
        column.AutoIncrement = False
        column.ReadOnly = False
        column.Unique = False
        myDataTable.Columns.Add(column)

        ' The type column is Int16, so the cell holds a whole number or DBNull; Button2_Click and
        ' DataGridView1_CurrentCellChanged decide which codes take effect.
        column = New DataColumn
        column.DataType = Type.GetType("System.Int16")
        column.ColumnName = "Тип"
        column.AutoIncrement = False
        column.ReadOnly = False
        column.Unique = False
        myDataTable.Columns.Add(column)

        column = New DataColumn
        column.DataType = Type.GetType("System.String")
        column.ColumnName = "Описание"
        column.AutoIncrement = False
        column.ReadOnly = False
        column.Unique = False
        myDataTable.Columns.Add(column)

        column = New DataColumn
        column.DataType = Type.GetType("System.Single")
        column.ColumnName = "Кота (м)"
        column.AutoIncrement = False
        column.ReadOnly = False
        column.Unique = False
        myDataTable.Columns.Add(column)

        ' One row per node, 1 to cnudo, in node order. The description is looked up in descn by
        ' the node's type, so at load time it matches tnudo.
        For i = 1 To cnudo
            rowSpace = myDataTable.NewRow()
            rowSpace("№") = i
            rowSpace("Възел") = nudo(i)
            rowSpace("Тип") = tnudo(i)
            rowSpace("Описание") = descn(tnudo(i))
            rowSpace("Кота (м)") = zn(i)
            myDataTable.Rows.Add(rowSpace)
        Next

        ' The curve columns are added in the order flow, head, efficiency, and the Leave handlers
        ' read them by index 0, 1 and 2 in that order.
        c5 = New DataColumn
        c5.DataType = Type.GetType("System.Single")
        c5.ColumnName = "Дебит (л/с)"
        c5.Unique = False
        myDataTable2.Columns.Add(c5)

        c4 = New DataColumn
        c4.DataType = Type.GetType("System.Single")
        c4.ColumnName = "Напор (м)"
        c4.Unique = False
        myDataTable2.Columns.Add(c4)

        c3 = New DataColumn
        c3.DataType = Type.GetType("System.Single")
        c3.ColumnName = "КПД (%)"
        c3.Unique = False
        myDataTable2.Columns.Add(c3)

        ' Column 0 holds Texto's label and is read-only; column 1 holds the value that
        ' DataGridView2_Leave reads back with Val.
        DataGridView2.ColumnCount = 2
        DataGridView2.Columns(0).Name = "Данни"
        DataGridView2.Columns(1).Name = "Стойност"
        DataGridView2.Columns("Данни").ReadOnly = True
        DataGridView2.AutoResizeColumns()
        DataGridView2.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        DataGridView2.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
        DataGridView2.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView2.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight

        ' the columns don't sort when the header is clicked
        DataGridView2.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView2.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView2.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

        ' nodo is the node whose values DataGridView2 shows; PorTipoDeNodo(1) fills the grids for
        ' the first row before DataGridView1 is bound. Reading tnudo(1) and ijoe(1) expects at
        ' least one node.
        nodo = 1
        PorTipoDeNodo(1)
        DataGridView1.DataSource = myDataTable
        DataGridView1.Columns("Описание").ReadOnly = True
        ' Grid row i - 1 must stay node i (DataGridView1_CurrentCellChanged), so no sorting here either.
        For Each c As DataGridViewColumn In DataGridView1.Columns
            c.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

        ' jprevio = 0 means the first cell move applies no type, because only leaving column 2
        ' does that.
        iprevio = 1
        jprevio = 0
        tnudoprevio = tnudo(1)

    End Sub

    ''' <summary>
    ''' Cancel closes without copying names, elevations or types from the table. Type changes
    ''' already applied by DataGridView1_CurrentCellChanged and values already written to ee by the
    ''' Leave handlers stay in the shared arrays.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs on each move of DataGridView1's current cell. It first applies a type typed into the
    ''' column 2 cell just left, then rebuilds DataGridView2 and the curve for the node that is now
    ''' current.
    ''' </summary>
    Private Sub DataGridView1_CurrentCellChanged(sender As Object, e As EventArgs) Handles DataGridView1.CurrentCellChanged

        Dim i, j As Int16
        Dim nuevoti As Int16
        Dim viejoti As Int16

        ' i is the 1-based node of the new current row and j is its column index; both are stored
        ' as the previous cell at the end.
        i = DataGridView1.CurrentCellAddress.Y + 1
        j = DataGridView1.CurrentCellAddress.X

        ' Only a move away from the type column applies a type, and it applies it to the row that
        ' was left (iprevio), which may differ from the new row. A blank type cell is skipped.
        If jprevio = 2 Then
            If Not IsDBNull(DataGridView1.Rows(iprevio - 1).Cells(2).Value) Then
                Select Case DataGridView1.Rows(iprevio - 1).Cells(2).Value
                    ' Types 28 to 31, 33, 36 to 39, 41 to 47, those above 48 and those below 0
                    ' are ignored here. tnudo stays unchanged while the cell keeps the typed number.
                    Case 28 To 31, 33

                    Case 36 To 39

                    Case 41 To 47

                    Case Is > 48, Is < 0

                    Case Else
                        ' Example: row 4 is changed from 13 to 16 and the user clicks row 5.
                        ' tnudo(4) becomes 16 and viejoti is 13 from tnudoprevio, so
                        ' CambiarTipoDeNodo(4, 13, 16) runs and the description cell shows
                        ' descn(16).
                        tnudo(iprevio) = DataGridView1.Rows(iprevio - 1).Cells(2).Value
                        nuevoti = tnudo(iprevio)
                        viejoti = tnudoprevio
                        If nuevoti <> viejoti Then
                            CambiarTipoDeNodo(iprevio, viejoti, nuevoti)
                            ' The description column was made read-only in Form9_Load; here it is
                            ' opened only to write the new text and then closed again.
                            DataGridView1.Rows(iprevio - 1).Cells("Описание").ReadOnly = False
                            DataGridView1.Rows(iprevio - 1).Cells("Описание").Value = descn(tnudo(iprevio))
                            DataGridView1.Rows(iprevio - 1).Cells("Описание").ReadOnly = True
                            HuboCambios = True
                        End If
                End Select
            End If
        End If

        ' Both are emptied before PorTipoDeNodo adds the rows and points for node i; otherwise the
        ' previous node's rows and points would remain. This runs after any CambiarTipoDeNodo
        ' above, so node i's offset in ijoe is already shifted.
        DataGridView2.Rows.Clear()
        myDataTable2.Clear()
        nodo = i
        PorTipoDeNodo(i)
        iprevio = i
        jprevio = j
        ' tnudoprevio is read after the type above is applied, so a later edit in the same row is
        ' compared with the newly applied type.
        tnudoprevio = tnudo(i)

    End Sub

    ''' <summary>
    ''' Changes node i's block in ee from type viejo to type nuevo. When cdn gives both types the
    ''' same size, the block stays in place and only some fields are cleared or set. Otherwise ee is
    ''' rebuilt into a new array, with the block cut or extended at its end and the offsets of the
    ''' later nodes shifted. Fields keep their position inside the block, so values the two types
    ''' share survive unless a case clears them. The copy takes cdn(viejo) as node i's current
    ''' length.
    ''' </summary>
    Public Sub CambiarTipoDeNodo(ByVal i As Integer, ByVal viejo As Int16, ByVal nuevo As Int16)

        Dim dtt As Integer
        Dim j As Integer
        Dim neema() As Single
        Dim k, m As Integer

        ' dtt > 0 means the new type needs dtt fewer entries, and dtt < 0 means it needs -dtt
        ' more. Example: cdn(viejo) = 10 and cdn(nuevo) = 16 give dtt = -6.
        dtt = cdn(viejo) - cdn(nuevo)

        ' Same size: nothing moves. Each case clears the fields of the old type that the new one
        ' should not inherit; an empty case leaves every value as it was.
        If dtt = 0 Then
            Select Case viejo
                Case 0, 7, 34
                    ' Types 7 and 34 show only field 1 (nfe(7, 1) and nfe(34, 1) are 1), so
                    ' clearing that field is enough.
                    ee(ijoe(i) + 1) = 0
                Case 1
                Case 2
                    ee(ijoe(i) + 18) = 1
                    ee(ijoe(i) + 4) = 0
                    ee(ijoe(i) + 23) = 0
                    ee(ijoe(i) + 8) = 0
                Case 5, 6
                    For j = ijoe(i) + 1 To ijoe(i + 1)
                        ee(j) = 0
                    Next j   '5
                Case 8
                    For j = ijoe(i) + 1 To ijoe(i + 1)
                        ee(j) = 0
                    Next j  ' 8
                Case 9
                    Select Case nuevo
                        Case 8
                        Case 11

                            For j = ijoe(i) + 1 To ijoe(i + 1)
                                ee(j) = 0
                            Next j

                        Case 35
                            For j = ijoe(i) + 1 To ijoe(i + 1)
                                ee(j) = 0
                            Next j   '35
                    End Select   '9
                Case 11
                    Select Case nuevo
                        Case 8, 9, 35
                            For j = ijoe(i) + 1 To ijoe(i + 1)
                                ee(j) = 0
                            Next j
                        Case 12
                        Case Else

                    End Select
                Case 12
                    Select Case nuevo
                        Case 8, 35
                            For j = ijoe(i) + 1 To ijoe(i + 1)
                                ee(j) = 0
                            Next j
                        Case 9
                            ' Type 12 keeps its valve fields at 7 to 9 (nfe(12, 5..7)) and type 9
                            ' reads the same values at 1 to 3 (nfe(9, 1..3)), so they are copied
                            ' down. This is the same-size form of the move the resize branch makes
                            ' from 12 to 9.
                            ee(ijoe(i) + 1) = ee(ijoe(i) + 7)
                            ee(ijoe(i) + 2) = ee(ijoe(i) + 8)
                            ee(ijoe(i) + 3) = ee(ijoe(i) + 9)
                        Case 11
                    End Select

                Case 35
                    For j = ijoe(i) + 1 To ijoe(i + 1)
                        ee(j) = 0
                    Next j

                ' Pump-to-pump changes in this same-size branch keep the shared fields (1, 2, 3,
                ' 35, 36, 37 and the curve at 4 to 34) and clear the extras from 38 up that the
                ' new type shows. Example: 13 to 22 clears 38 to 43, the offsets of type 22's rows
                ' 7 to 12.
                Case 13
                    Select Case nuevo
                        Case 14, 32
                        Case 15, 16
                            ee(ijoe(i) + 38) = 0
                        Case 21, 23, 24
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 40) = 0
                            ee(ijoe(i) + 41) = 0
                        Case 22
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 40) = 0
                            ee(ijoe(i) + 41) = 0
                            ee(ijoe(i) + 42) = 0
                            ee(ijoe(i) + 43) = 0
                        Case 17, 18, 19, 20, 25, 26, 27, 28, 29, 30, 31

                    End Select

                Case 14
                    Select Case nuevo
                        Case 13, 32
                        Case 15, 16
                            ee(ijoe(i) + 38) = 0
                        Case 21, 23, 24
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 40) = 0
                            ee(ijoe(i) + 41) = 0
                        Case 22
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 40) = 0
                            ee(ijoe(i) + 41) = 0
                            ee(ijoe(i) + 42) = 0
                            ee(ijoe(i) + 43) = 0
                        Case 14, 17, 18, 19, 20, 25, 26, 27, 28, 29, 30, 31

                    End Select
                Case 15
                    Select Case nuevo
                        Case 13, 14, 32
                        Case 16
                            ee(ijoe(i) + 38) = 0
                        Case 21, 23, 24
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 40) = 0
                            ee(ijoe(i) + 41) = 0
                        Case 22
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 40) = 0
                            ee(ijoe(i) + 41) = 0
                            ee(ijoe(i) + 42) = 0
                            ee(ijoe(i) + 43) = 0
                        Case 15, 17, 18, 19, 20, 25, 26, 27, 28, 29, 30, 31

                    End Select

                Case 16
                    Select Case nuevo
                        Case 13, 14, 32
                        Case 15
                            ee(ijoe(i) + 38) = 0
                        Case 21, 23, 24
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 40) = 0
                            ee(ijoe(i) + 41) = 0
                        Case 22
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 40) = 0
                            ee(ijoe(i) + 41) = 0
                            ee(ijoe(i) + 42) = 0
                            ee(ijoe(i) + 43) = 0
                        Case 16, 17, 18, 19, 20, 25, 26, 27, 28, 29, 30, 31
                    End Select

                Case 21
                    Select Case nuevo
                        Case 13, 14, 32
                        Case 15, 16
                            ee(ijoe(i) + 38) = 0
                        Case 23, 24
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 40) = 0
                            ee(ijoe(i) + 41) = 0
                        Case 22
                            ee(ijoe(i) + 41) = 0
                            ee(ijoe(i) + 42) = 0
                            ee(ijoe(i) + 43) = 0
                        Case 17, 18, 19, 20, 21, 25, 26, 27, 28, 29, 30, 31
                    End Select

                Case 22

                    Select Case nuevo
                        Case 13, 14, 32
                        Case 15, 16
                            ee(ijoe(i) + 38) = 0
                        Case 23, 24
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 40) = 0
                            ee(ijoe(i) + 41) = 0
                        Case 21
                            ee(ijoe(i) + 41) = 0
                            ee(ijoe(i) + 42) = 0
                            ee(ijoe(i) + 43) = 0

                        Case 17, 18, 19, 20, 22, 25, 26, 27, 28, 29, 30, 31
                    End Select

                Case 23, 24
                    Select Case nuevo
                        Case 13, 14, 32
                        Case 15, 16
                            ee(ijoe(i) + 38) = 0
                        Case 21
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 40) = 0
                            ee(ijoe(i) + 41) = 0
                        Case 22
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 40) = 0
                            ee(ijoe(i) + 41) = 0
                            ee(ijoe(i) + 42) = 0
                            ee(ijoe(i) + 43) = 0
                        Case 17, 18, 19, 20, 23, 24, 25, 26, 27, 28, 29, 30, 31

                    End Select

                Case 32
                    ' Types 32 and 48 clear field 37 first. Neither shows field 37 among its rows:
                    ' cden(32) is 5, and type 48 shows field 38 in its sixth row instead.
                    ee(ijoe(i) + 37) = 0
                    Select Case nuevo
                        Case 13, 14
                        Case 15, 16
                            ee(ijoe(i) + 38) = 0
                        Case 21, 23, 24
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 40) = 0
                            ee(ijoe(i) + 41) = 0
                        Case 22
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 40) = 0
                            ee(ijoe(i) + 41) = 0
                            ee(ijoe(i) + 42) = 0
                            ee(ijoe(i) + 43) = 0
                        Case 17, 18, 19, 20

                    End Select

                Case 48
                    ee(ijoe(i) + 37) = 0
                    Select Case nuevo
                        Case 13, 14
                        Case 15, 16
                            ee(ijoe(i) + 38) = 0
                        Case 21, 23, 24
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 40) = 0
                            ee(ijoe(i) + 41) = 0
                        Case 22
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 40) = 0
                            ee(ijoe(i) + 41) = 0
                            ee(ijoe(i) + 42) = 0
                            ee(ijoe(i) + 43) = 0
                        Case 17, 18, 19, 20

                    End Select

                Case 17, 18
                    ' Types 17 and 18 use 38 to 45, 68 and 71 for their extra rows (nfe(17,
                    ' 7..16)); all of these are cleared whatever the new type.
                    ee(ijoe(i) + 38) = 0
                    ee(ijoe(i) + 39) = 0
                    ee(ijoe(i) + 40) = 0
                    ee(ijoe(i) + 41) = 0
                    ee(ijoe(i) + 42) = 0
                    ee(ijoe(i) + 43) = 0
                    ee(ijoe(i) + 44) = 0
                    ee(ijoe(i) + 45) = 0
                    ee(ijoe(i) + 68) = 0
                    ee(ijoe(i) + 71) = 0
                Case 19, 20
                    ee(ijoe(i) + 68) = 1
                Case 25, 26
                Case 27
                    ' Fields 13 and 14 are type 27's rows 13 and 12 (nfe(27, 12) = 14, nfe(27, 13)
                    ' = 13).
                    ee(ijoe(i) + 14) = 1
                    ee(ijoe(i) + 13) = 1
                Case 28, 29, 30, 31, 33
                Case Else
                    ' Any other old type, including those without a case of their own, has its
                    ' whole block ijoe(i) + 1 to ijoe(i + 1) cleared.
                    For j = ijoe(i) + 1 To ijoe(i + 1)
                        ee(j) = 0
                    Next j
            End Select

        Else
            ' This reverses the 9 to 12 move below, before the cut loses fields 28 to 31: valve
            ' fields 7 to 9 go back to 1 to 3, and the pairs at 12 to 31 move down by 4.
            If viejo = 12 And nuevo = 9 Then
                ee(ijoe(i) + 1) = ee(ijoe(i) + 7)
                ee(ijoe(i) + 2) = ee(ijoe(i) + 8)
                ee(ijoe(i) + 3) = ee(ijoe(i) + 9)
                ' Ascending, so each source j + 4 is read before it is itself overwritten. Fields
                ' 8 and 9 were copied to 2 and 3 above, before this loop replaces them.
                For j = 8 To 27
                    ee(ijoe(i) + j) = ee(ijoe(i) + j + 4)
                Next
            End If
            ' neema holds the new total, ijoe(cnudo + 1) - dtt, and its index 0 is unused, as in
            ' ee. A new Single array starts at zero, so every entry not copied into it comes out
            ' as 0.
            ReDim neema(ijoe(cnudo + 1) - dtt)
            Dim m1 As Integer

            ' Growing: copies the blocks before node i, shifts the later offsets up by -dtt,
            ' copies node i's old cdn(viejo) entries, then copies the later blocks to their
            ' shifted places. Example: node 1 goes from 10 to 16 entries with node 2 at 11 to 16.
            ' dtt = -6, ijoe(2) becomes 16 and ijoe(3) 22, neema(17..22) = ee(11..16), and
            ' neema(11..16) stay 0 as node 1's new fields.
            If dtt < 0 Then
                For m = 1 To ijoe(i)
                    neema(m) = ee(m)
                Next m
                For m = i + 1 To cnudo + 1
                    ijoe(m) = ijoe(m) - dtt
                Next m
                For m = ijoe(i) + 1 To ijoe(i) + cdn(viejo)
                    neema(m) = ee(m)
                Next m
                ' Runs from the new end down to the first entry after node i; each target m takes
                ' ee(m + dtt), which lies -dtt places lower.
                For m = ijoe(cnudo + 1) To ijoe(i + 1) + 1 Step -1
                    neema(m) = ee(m + dtt)
                Next m
            Else
                ' Shrinking: the later offsets move down by dtt first, so ijoe(i + 1) is already
                ' the new end of node i. The later blocks are copied from dtt places higher, then
                ' everything up to that new end is copied, which keeps the first cdn(nuevo)
                ' entries of node i and drops the rest. Example: 16 to 10 entries, dtt = 6, keeps
                ' node i's fields 1 to 10.
                For m = i + 1 To cnudo + 1
                    ijoe(m) = ijoe(m) - dtt
                Next m
                For m = ijoe(i + 1) + 1 To ijoe(cnudo + 1)
                    neema(m) = ee(m + dtt)
                Next m
                For m1 = 1 To ijoe(i + 1)
                    neema(m1) = ee(m1)
                Next m1
            End If

            ' ee is replaced by an array of exactly the new total and filled from neema; after
            ' this step ijoe and ee agree again.
            ReDim ee(ijoe(cnudo + 1))

            For k = 1 To ijoe(cnudo + 1)
                ee(k) = neema(k)
            Next k

            neema = Nothing

            ' Clearing here works on the block at its new length; a case that clears ijoe(i) + 1
            ' to ijoe(i + 1) clears exactly the new block.
            Select Case viejo
                Case 2
                    Select Case nuevo
                        Case 3
                            ' 2 to 3 keeps fields 1 to 3, which both types show, and clears field
                            ' 12, type 3's fourth row.
                            ee(ijoe(i) + 12) = 0
                        Case 4
                            ee(ijoe(i) + 4) = 0
                            ee(ijoe(i) + 5) = 0
                            ee(ijoe(i) + 6) = 0
                        Case Else
                            For j = ijoe(i) + 1 To ijoe(i + 1)
                                ee(j) = 0
                            Next j
                    End Select   '2
                Case 3
                    Select Case nuevo
                        Case 2

                            ' 3 to 2 clears 36, 5 and 6, type 2's rows 3, 5 and 6, which type 3
                            ' does not share.
                            ee(ijoe(i) + 36) = 0
                            ee(ijoe(i) + 5) = 0
                            ee(ijoe(i) + 6) = 0
                        Case 4

                            ee(ijoe(i) + 4) = 0
                            ee(ijoe(i) + 5) = 0
                            ee(ijoe(i) + 6) = 0
                        Case Else
                            For j = ijoe(i) + 1 To ijoe(i + 1)
                                ee(j) = 0
                            Next j
                    End Select
                Case 4
                    Select Case nuevo
                        Case 2, 3
                        Case Else
                            For j = ijoe(i) + 1 To ijoe(i + 1)
                                ee(j) = 0
                            Next j
                    End Select   '4

                Case 9
                    Select Case nuevo
                        Case 12
                            ' Downward, so no pair is overwritten before it is copied.
                            For j = 31 To 12 Step -1
                                ee(ijoe(i) + j) = ee(ijoe(i) + j - 4)
                            Next

                            ' Fields 1 to 3 move to 7 to 9 only after the loop above has moved
                            ' fields 8 and 9 to 12 and 13; in the other order those two would be
                            ' overwritten first. Field 4 is then cleared along with 1 to 3, which
                            ' type 12 shows as its absorber rows.
                            ee(ijoe(i) + 7) = ee(ijoe(i) + 1)
                            ee(ijoe(i) + 8) = ee(ijoe(i) + 2)
                            ee(ijoe(i) + 9) = ee(ijoe(i) + 3)

                            ee(ijoe(i) + 1) = 0
                            ee(ijoe(i) + 2) = 0
                            ee(ijoe(i) + 3) = 0
                            ee(ijoe(i) + 4) = 0

                    End Select   '9
                Case 10
                    Select Case nuevo
                        Case 11
                        Case 12
                            ' 10 to 12 keeps fields 1 to 4, which both types show as their first
                            ' four rows, and clears 7 to 10, where type 12 holds its valve fields.
                            ee(ijoe(i) + 7) = 0
                            ee(ijoe(i) + 8) = 0
                            ee(ijoe(i) + 9) = 0
                            ee(ijoe(i) + 10) = 0
                        Case Else
                            For j = ijoe(i) + 1 To ijoe(i + 1)
                                ee(j) = 0
                            Next j
                    End Select   '10
                Case 11
                    Select Case nuevo
                        Case 10
                        Case Else
                            For j = ijoe(i) + 1 To ijoe(i + 1)
                                ee(j) = 0
                            Next j
                    End Select   '11
                Case 12
                    Select Case nuevo
                        ' The fields were moved before the block was cut (above).
                        Case 9

                        Case Else
                            For j = ijoe(i) + 1 To ijoe(i + 1)
                                ee(j) = 0
                            Next j
                    End Select   '12

                Case 13, 14, 15, 16, 32, 48

                    Select Case nuevo
                        Case 17, 18
                            ' A pump type moving to 17 or 18 keeps the shared pump fields and
                            ' clears every field of the new extra rows, so those rows start at 0.
                            ee(ijoe(i) + 68) = 0
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 71) = 0
                            ee(ijoe(i) + 40) = 0
                            ee(ijoe(i) + 41) = 0
                            ee(ijoe(i) + 42) = 0
                            ee(ijoe(i) + 43) = 0
                            ee(ijoe(i) + 44) = 0
                            ee(ijoe(i) + 45) = 0

                        Case 19, 20
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 71) = 0
                            ee(ijoe(i) + 40) = 0
                            ee(ijoe(i) + 41) = 0
                            ee(ijoe(i) + 42) = 0

                        Case Else
                            For j = ijoe(i) + 1 To ijoe(i + 1)
                                ee(j) = 0
                            Next j
                    End Select

                Case 17, 18
                    Select Case nuevo
                        Case 13, 14, 32
                        Case 15, 16
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 40) = 0
                        Case 19, 20
                            ee(ijoe(i) + 38) = 0

                        Case 21, 23, 24
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 40) = 0
                            ee(ijoe(i) + 41) = 0
                        Case 22
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 40) = 0
                            ee(ijoe(i) + 41) = 0
                            ee(ijoe(i) + 42) = 0
                            ee(ijoe(i) + 43) = 0

                        Case Else
                            For j = ijoe(i) + 1 To ijoe(i + 1)
                                ee(j) = 0
                            Next j
                    End Select

                Case 19, 20
                    Select Case nuevo
                        Case 13, 14, 32
                        Case 15
                            ee(ijoe(i) + 38) = 0
                        Case 16
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 40) = 0
                        Case 21
                            ee(ijoe(i) + 41) = 0
                        Case 22
                            ee(ijoe(i) + 41) = 0
                            ee(ijoe(i) + 42) = 0
                            ee(ijoe(i) + 43) = 0
                        Case 23, 24
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 40) = 0
                            ee(ijoe(i) + 41) = 0
                        Case Else
                            For j = ijoe(i) + 1 To ijoe(i + 1)
                                ee(j) = 0
                            Next j
                    End Select

                ' 21 and 22 changing to 32 keep everything that survived the cut, since type 32
                ' shows only fields 1, 2, 3, 35 and 36.
                Case 21, 22
                    Select Case nuevo
                        Case 17, 18
                            ee(ijoe(i) + 68) = 0
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 71) = 0
                            ee(ijoe(i) + 40) = 0
                            ee(ijoe(i) + 41) = 0
                            ee(ijoe(i) + 42) = 0
                            ee(ijoe(i) + 43) = 0
                            ee(ijoe(i) + 44) = 0
                            ee(ijoe(i) + 45) = 0

                        Case 19, 20
                            ee(ijoe(i) + 71) = 0
                            ee(ijoe(i) + 41) = 0
                            ee(ijoe(i) + 42) = 0
                        Case 32
                        Case Else
                            For j = ijoe(i) + 1 To ijoe(i + 1)
                                ee(j) = 0
                            Next j

                    End Select

                Case 23, 24
                    Select Case nuevo

                        Case 17, 18
                            ee(ijoe(i) + 68) = 0
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 71) = 0
                            ee(ijoe(i) + 40) = 0
                            ee(ijoe(i) + 41) = 0
                            ee(ijoe(i) + 42) = 0
                            ee(ijoe(i) + 43) = 0
                            ee(ijoe(i) + 44) = 0
                            ee(ijoe(i) + 45) = 0

                        Case 19, 20
                            ee(ijoe(i) + 38) = 0
                            ee(ijoe(i) + 39) = 0
                            ee(ijoe(i) + 71) = 0
                            ee(ijoe(i) + 41) = 0
                            ee(ijoe(i) + 42) = 0
                            ee(ijoe(i) + 43) = 0

                        Case 32
                        Case Else
                            For j = ijoe(i) + 1 To ijoe(i + 1)
                                ee(j) = 0
                            Next j
                    End Select

                Case Else
                    For j = ijoe(i) + 1 To ijoe(i + 1)
                        ee(j) = 0
                    Next j
            End Select    'viejo

        End If

    End Sub

    ''' <summary>
    ''' Returns the label for row j of type i in DataGridView2, using the same row numbering as nfe;
    ''' an unlisted type or row gives an empty string. Types 13 to 24 share rows 1 to 6 (fields 1,
    ''' 2, 3, 35, 36, 37) and differ from row 7 on.
    ''' </summary>
    Public Function Texto(ByVal i As Int16, ByVal j As Int16) As String
        Texto = ""
        Select Case i
            Case 1
                Select Case j
                    Case 1
                        Texto = "Брой виндкесели"
                    Case 2
                        Texto = "Диаметър на виндкесела (мм)"
                    Case 3
                        Texto = "Диаметър на тръбната връзка (мм)"
                    Case 4
                        Texto = "Дължина на тръбната връзка (m)"
                    Case 5
                        Texto = "Кота дъно виндкесел (м)"
                    Case 6
                        Texto = "Кота таван виндкесел (м)"
                    Case 7
                        Texto = "Коеф. загуби при втичане (с2/м5)"
                    Case 8
                        Texto = "Коеф. загуби при изтичане (с2/м5)"
                    Case 9
                        Texto = "Кота водно ниво във виндкесела (м)"
                    Case 10
                        Texto = "Експонент на закона за компрес. на въздуха"

                End Select
            Case 2
                Select Case j
                    Case 1
                        Texto = "Диаметър на водната кула (мм)"
                    Case 2
                        Texto = "Диаметър на тръбната връзка (мм)"
                    Case 3
                        Texto = "Дължина на тръбната връзка (м)"
                    Case 4
                        Texto = "Кота дъно водна кула (м)"
                    Case 5
                        Texto = "Коеф. загуби при втичане (s2/m5)"
                    Case 6
                        Texto = "Коеф. загуби при изтичане (s2/m5)"

                End Select
            Case 3
                Select Case j

                    Case 1
                        Texto = "Диаметър на резервоара (мм)"
                    Case 2
                        Texto = "Диаметър на тръбната връзка (мм)"
                    Case 3
                        Texto = "Кота дъно резервоар (м)"
                    Case 4
                        Texto = "Кота работно водно ниво в резервоара (м)"
                End Select

            Case 4
                Select Case j
                    Case 1
                        Texto = "Диаметър на резервоара (мм)"
                    Case 2
                        Texto = "Диаметър на тръбната връзка (мм)"
                    Case 3
                        Texto = "Кота дъно резервоар (м)"
                    Case 4
                        Texto = "Дължина на резервоара (м)"
                    Case 5
                        Texto = "Брой въздушници"
                    Case 6
                        Texto = "Диаметър на отвора (мм)"

                End Select
            Case 5, 6
                Select Case j
                    Case 1
                        Texto = "Брой въздушници"
                    Case 2
                        Texto = "Диаметър на отвора (мм)"
                End Select
            Case 7
                Texto = "Кота водно ниво (м)"
            Case 9
                Select Case j
                    Case 1
                        Texto = "Тип спирателен кран"
                    Case 2
                        Texto = "Диаметър на спирателния кран (мм)"
                    Case 3
                        Texto = "Диаграма на затваряне"
                End Select
            Case 10, 11
                Select Case j

                    Case 1
                        Texto = "Брой удароубиватели"
                    Case 2
                        Texto = "Налягане на задействане (м)"
                    Case 3
                        Texto = "Налягане на пределно отваряне (м)"
                    Case 4
                        Texto = "Дебит при пределно отваряне (л/с)"
                End Select
            Case 12
                Select Case j
                    Case 1
                        Texto = "Брой удароубиватели"
                    Case 2
                        Texto = "Налягане на задействане (м)"
                    Case 3
                        Texto = "Налягане на пределно отваряне (м)"
                    Case 4
                        Texto = "Дебит при пределно отваряне (л/с)"
                    Case 5
                        Texto = "Тип спирателен кран"
                    Case 6
                        Texto = "Диаметър на спирателния кран (мм)"
                    Case 7
                        Texto = "Диаграма на затваряне"
                End Select
            ' Example: Texto(17, 7) is the number of air vessels, stored at nfe(17, 7) = 68.
            Case 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24
                Select Case j
                    Case 1
                        Texto = "Брой помпи"
                    Case 2
                        Texto = "Номинални обороти в минута"
                    Case 3
                        Texto = "Махов момент GD2 (kg.m2)"
                    Case 4
                        Texto = "Местни загуби на напор (м)"
                    Case 5
                        Texto = "Q с което са изчислени (л/с)"
                    Case 6
                        Texto = "Кота водно ниво (м)"
                    Case 7
                        Select Case i
                            Case 15
                                Texto = "Диаметър на байпаса (мм)"
                            Case 16
                                Texto = "Диаметър на затворния орган (мм)"
                            Case 17, 18
                                Texto = "Брой виндкесели"
                            Case 19, 20
                                Texto = "Диаметър на водната кула (мм)"
                            Case 21, 22
                                Texto = "Диаметър на резервоара (мм)"
                            Case 23, 24
                                Texto = "Брой удароубиватели"
                        End Select


                    Case 8
                        Select Case i

                            Case 16
                                Texto = "Тип затворен орган"
                            Case 17, 18
                                Texto = "Диаметър на виндкесела (мм)"
                            Case 19, 20, 21, 22
                                Texto = "Диаметър на тръбната връзка (мм)"
                            Case 23, 24
                                Texto = "Налягане на задействане (м)"

                        End Select

                    Case 9
                        Select Case i

                            Case 16
                                Texto = "Диаграма на затваряне"

                            Case 17, 18
                                Texto = "Диаметър на тръбната връзка (мм)"

                            Case 19, 20
                                Texto = "Дължина на тръбната връзка (м)"

                            Case 21, 22
                                Texto = "Кота дъно резервоар (м)"

                            Case 23, 24
                                Texto = "Налягане на пределно отваряне (м)"

                        End Select

                    Case 10
                        Select Case i
                            Case 16
                                Texto = "Curvas WH y WH"
                            Case 17, 18
                                Texto = "Дължина на тръбната връзка"
                            Case 19, 20
                                Texto = "Кота дъно водна кула (м)"
                            Case 21
                                Texto = "Кота работно водно ниво в резервоара (м)"
                            Case 22
                                Texto = "Дължина на резервоара (м)"
                            Case 23, 24
                                Texto = "Дебит при пределно отваряне (л/с)"
                        End Select

                    Case 11
                        Select Case i
                            Case 17, 18
                                Texto = "Кота дъно виндкесел (м)"

                            Case 19, 20
                                Texto = "Коеф. загуби при втичане (с2/м5)"

                            ' Type 21 has no label for rows 11 and 12; cden(21) is 10, so those
                            ' rows are never requested.
                            Case 22
                                Texto = "Брой въздушници"
                            Case 21
                        End Select
                    Case 12
                        Select Case i
                            Case 17, 18
                                Texto = "Кота таван (м)"
                            Case 19, 20
                                Texto = "Коеф. загуби при изтичане (с2/м5)"
                            Case 22
                                Texto = "Диаметър на отвора (мм)"
                            Case 21
                        End Select
                    Case 13
                        Select Case i
                            Case 17, 18
                                Texto = "Коеф. загуби при втичане (с2/м5)"
                        End Select
                    Case 14
                        Select Case i
                            Case 17, 18
                                Texto = "Коеф. загуби при изтичане (с2/м5)"
                        End Select
                    Case 15
                        Select Case i
                            Case 17, 18
                                Texto = "Кота водно ниво във виндкесела (м)"
                        End Select

                    Case 16
                        Select Case i
                            Case 17, 18
                                Texto = "Експонент на закона за компрес. на въздуха"
                        End Select
                End Select
            Case 25, 26
                Select Case j
                    Case 1
                        Texto = "Брой турбини"
                    Case 2
                        Texto = "Номинални обороти/мин"
                    Case 3
                        Texto = "Махов момент GD2 (kg.m2)"
                    Case 4
                        Texto = "Максимален КПД на турбината (%)"
                    Case 5
                        Texto = "Степен на отваряне за макс. КПД (%)"
                    Case 6
                        Texto = "Оптимални обороти/мин"
                    Case 7
                        Texto = "Време за затваряне на направляващия апарат (с)"
                    Case 8
                        Texto = "Местни загуби на напор ВЕЦ (м)"
                    Case 9
                        Texto = "Q с което са изчислени (л/с)"
                    Case 10
                        Texto = "Кота водно ниво (м)"
                    Case 11
                        Texto = "Специфични обороти (метрични, 110-680)"
                End Select

            Case 27
                Select Case j
                    Case 1
                        Texto = "Брой турбини"
                    Case 2
                        Texto = "Номинални обороти/мин"
                    Case 3
                        Texto = "Махов момент GD2 (kg.m2)"
                    Case 4
                        Texto = "Максимален КПД на турбината (%)"
                    Case 5
                        Texto = "Степен на отваряне за макс. КПД (%)"
                    Case 6
                        Texto = "Оптимални обороти/мин"
                    Case 7
                        Texto = "Време за отваряне на направляващия апарат (с)"
                    Case 8
                        Texto = "Местни загуби на напор ВЕЦ (м)"
                    Case 9
                        Texto = "Q с което са изчислени (л/с)"
                    Case 10
                        Texto = "Кота водно ниво (м)"
                    Case 11
                        Texto = "Специфични обороти (метрични, 110-680)"
                    Case 12
                        Texto = "Номинален дебит една турбина (л/с)"
                    Case 13
                        Texto = "Номинален напор една турбина (м)"
                End Select
            ' Type 32 has five rows, without the water level row 6 that types 13 to 24 have
            ' (cden(32) = 5).
            Case 32
                Select Case j
                    Case 1
                        Texto = "Брой помпи"
                    Case 2
                        Texto = "Номинални обороти в минута"
                    Case 3
                        Texto = "Махов момент GD2 (kg.m2)"
                    Case 4
                        Texto = "Местни загуби на напор (м)"
                    Case 5
                        Texto = "Q с което са изчислени (л/с)"

                End Select
            Case 35
                Select Case j
                    Case 1
                        Texto = "Максимален дебит  (л/с)"
                    Case 2
                        Texto = "Номинален напор (м)"
                End Select
            Case 40
                Select Case j
                    Case 1

                        Texto = "Тип затворен орган"
                    Case 2
                        Texto = "Диаметър на затворния орган (мм)"
                    Case 3
                        Texto = "Време в което започва отварянето (с)"
                    Case 4
                        Texto = "Време в което приключва отварянето (с)"
                    Case 5
                        Texto = "Предполагаем дебит (л/с)"
                    Case 6
                        Texto = "Предполагаемо налягане (м)"
                End Select
            ' Type 48's rows 6 to 8 are the closure device diameter, the valve type and the
            ' closure diagram; PorTipoDeNodo turns grid rows 6 and 7 into a combo box and a
            ' button.
            Case 48
                Select Case j
                    Case 1
                        Texto = "Брой помпи"
                    Case 2
                        Texto = "Номинални обороти в минута"
                    Case 3
                        Texto = "Махов момент GD2 (kg.m2)"
                    Case 4
                        Texto = "Местни загуби на напор (м)"
                    Case 5
                        Texto = "Q с което са изчислени (л/с)"
                    Case 6
                        Texto = "Диаметър на затворния орган (мм)"
                    Case 7
                        Texto = "Тип затворен орган"
                    Case 8
                        Texto = "Диаграма на затваряне"
                End Select
        End Select

    End Function

    ''' <summary>
    ''' Commits each DataGridView2 edit as soon as the cell is dirty, so a choice in a valve combo
    ''' box is already in Value when DataGridView2_Leave compares it with tvalvula.
    ''' </summary>
    Private Sub DataGridView2_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles DataGridView2.CurrentCellDirtyStateChanged
        If DataGridView2.IsCurrentCellDirty Then
            DataGridView2.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub


    ''' <summary>
    ''' Writes DataGridView2's value column back into the current node's block of ee. Grid row r - 1
    ''' goes to offset nfe(tnudo(nodo), r), except where a type's case lists the offsets itself.
    ''' Numbers are read with Val, which takes a leading number with a period as separator and gives
    ''' 0 for text that does not start with one.
    ''' </summary>
    Private Sub DataGridView2_Leave(sender As Object, e As EventArgs) Handles DataGridView2.Leave

        Dim rowA As DataRow
        Dim comboCBMetodo As DataGridViewComboBoxCell
        Dim i, j As Integer
        Dim rows1() As DataRow
        Dim m1 As Single
        Dim rows2() As DataRow
        Dim m2 As Single
        Dim rows3() As DataRow
        Dim m3 As Single
        Dim rows4() As DataRow
        Dim m4 As Single
        Dim ki As Integer

        Select Case tnudo(nodo)

            ' Types 0, 28 to 31 and 33 have no rows, so nothing is written.
            Case 0, 28, 29, 30, 31, 33

            Case 7
                ee(ijoe(nodo) + 1) = Val(DataGridView2.Rows(0).Cells(1).Value)

            Case 9

                ' Row 0 is the valve combo box; its text is turned back into the 1-based index i
                ' for which tvalvula(i - 1) equals it. When no entry matches, field 1 keeps its
                ' value. Row 2 is the closure diagram button and is not read.
                comboCBMetodo = DataGridView2.Rows(0).Cells(1)
                For i = 1 To 7
                    If comboCBMetodo.Value = tvalvula(i - 1) Then
                        ee(ijoe(nodo) + 1) = i
                        Exit For
                    End If
                Next i
                ee(ijoe(nodo) + nfe(tnudo(nodo), 2)) = Val(DataGridView2.Rows(1).Cells(1).Value)

            Case 12
                ' Rows 0 to 3 are the absorber fields 1 to 4; row 4 is the valve combo box, stored
                ' as an index at field 7.
                For i = 1 To 4
                    ee(ijoe(nodo) + nfe(tnudo(nodo), i)) = Val(DataGridView2.Rows(i - 1).Cells(1).Value)
                Next i

                For i = 1 To 7
                    If DataGridView2.Rows(4).Cells(1).Value = tvalvula(i - 1) Then
                        ee(ijoe(nodo) + 7) = i
                        Exit For
                    End If
                Next i
                ' With cden(12) = 7 this runs once: row 5, the valve diameter, goes to nfe(12, 6)
                ' = 8. The - 1 leaves out row 6, the closure diagram button.
                For i = 6 To cden(tnudo(nodo)) - 1
                    ee(ijoe(nodo) + nfe(tnudo(nodo), i)) = Val(DataGridView2.Rows(i - 1).Cells(1).Value)
                Next i

            Case 13 To 24, 32, 48

                ' Rows 0 to 4 are the five fields every pump type shows: 1, 2, 3, 35 and 36. Type
                ' 32 has no further rows and no inner case.
                ee(ijoe(nodo) + 1) = Val(DataGridView2.Rows(0).Cells(1).Value)
                ee(ijoe(nodo) + 2) = Val(DataGridView2.Rows(1).Cells(1).Value)
                ee(ijoe(nodo) + 3) = Val(DataGridView2.Rows(2).Cells(1).Value)
                ee(ijoe(nodo) + 35) = Val(DataGridView2.Rows(3).Cells(1).Value)
                ee(ijoe(nodo) + 36) = Val(DataGridView2.Rows(4).Cells(1).Value)
                Select Case tnudo(nodo)

                    Case 13, 14

                        ee(ijoe(nodo) + 37) = Val(DataGridView2.Rows(5).Cells(1).Value)

                    Case 15
                        ee(ijoe(nodo) + 37) = Val(DataGridView2.Rows(5).Cells(1).Value)
                        ee(ijoe(nodo) + 38) = Val(DataGridView2.Rows(6).Cells(1).Value)

                    Case 16
                        ee(ijoe(nodo) + 37) = Val(DataGridView2.Rows(5).Cells(1).Value)
                        ee(ijoe(nodo) + 38) = Val(DataGridView2.Rows(6).Cells(1).Value)
                        For i = 1 To 7
                            If DataGridView2.Rows(7).Cells(1).Value = tvalvula(i - 1) Then
                                ee(ijoe(nodo) + 39) = i
                                Exit For
                            End If
                        Next i

                    ' Rows 5 to 15 go to 37, 68, 38, 39, 71 and 40 to 45, the same offsets as
                    ' nfe(17, 6..16); in the loop, row i - 1 goes to i + 29.
                    Case 17, 18

                        ee(ijoe(nodo) + 37) = Val(DataGridView2.Rows(5).Cells(1).Value)
                        ee(ijoe(nodo) + 68) = Val(DataGridView2.Rows(6).Cells(1).Value)
                        ee(ijoe(nodo) + 38) = Val(DataGridView2.Rows(7).Cells(1).Value)
                        ee(ijoe(nodo) + 39) = Val(DataGridView2.Rows(8).Cells(1).Value)
                        ee(ijoe(nodo) + 71) = Val(DataGridView2.Rows(9).Cells(1).Value)
                        For i = 11 To 16
                            ee(ijoe(nodo) + i + 29) = Val(DataGridView2.Rows(i - 1).Cells(1).Value)
                        Next i
                    ' Rows 6 and 7 go to 38 and 39, row 8 to 71, and rows 9 to 11 to 41 to 43, as
                    ' in nfe(19, 7..12).
                    Case 19, 20

                        ee(ijoe(nodo) + 37) = Val(DataGridView2.Rows(5).Cells(1).Value)
                        For i = 6 To 7
                            ee(ijoe(nodo) + i + 32) = Val(DataGridView2.Rows(i).Cells(1).Value)
                        Next i

                        ee(ijoe(nodo) + 71) = Val(DataGridView2.Rows(8).Cells(1).Value)
                        For i = 9 To 11
                            ee(ijoe(nodo) + i + 32) = Val(DataGridView2.Rows(i).Cells(1).Value)
                        Next i

                    Case 21

                        ee(ijoe(nodo) + 37) = Val(DataGridView2.Rows(5).Cells(1).Value)
                        For i = 7 To 10
                            ' Writes the same value, i + 31, that PorTipoDeNodo gives nfe(21, i).
                            nfe(21, i) = i + 31
                            ee(ijoe(nodo) + i + 31) = Val(DataGridView2.Rows(i - 1).Cells(1).Value)
                        Next i


                    Case 22

                        ee(ijoe(nodo) + 37) = Val(DataGridView2.Rows(5).Cells(1).Value)
                        For i = 7 To 12
                            ee(ijoe(nodo) + i + 31) = Val(DataGridView2.Rows(i - 1).Cells(1).Value)
                        Next i

                    Case 23, 24
                        ee(ijoe(nodo) + 37) = Val(DataGridView2.Rows(5).Cells(1).Value)
                        For i = 7 To 10
                            ee(ijoe(nodo) + i + 31) = Val(DataGridView2.Rows(i - 1).Cells(1).Value)
                        Next i

                    Case 48
                        ' Type 48's sixth row, the closure device diameter, is field 38, not 37.
                        ' Row 6 is the valve combo box, stored as an index at 39, and row 7 is the
                        ' closure diagram button.
                        ee(ijoe(nodo) + 38) = Val(DataGridView2.Rows(5).Cells(1).Value)
                        For i = 1 To 7
                            If DataGridView2.Rows(6).Cells(1).Value = tvalvula(i - 1) Then
                                ee(ijoe(nodo) + 39) = i
                                Exit For
                            End If
                        Next i

                End Select

                '---------------------------------------------------------

                ki = myDataTable2.Rows.Count

                ' The curve is stored as a count at field 4 and up to 10 points: flows at 5 to 14,
                ' heads at 15 to 24, efficiencies at 25 to 34. With more than 10 rows the first 10
                ' are kept, since an 11th flow would land on field 15, the first head. Fewer than
                ' 3 rows only warns and leaves the stored curve as it was. Example: 12 rows store
                ' a count of 10, and rows 11 and 12 are dropped.
                If ki > 10 Then
                    ShowMsg("Не може да се дадат над 10 точки за помпената характеристика.", ShowMsgImage.Alert, "Грешка")
                    ee(ijoe(nodo) + 4) = 10
                    rows1 = myDataTable2.Select(Nothing, Nothing, DataViewRowState.CurrentRows)
                    For m1 = 1 To ee(ijoe(nodo) + 4)
                        rowA = rows1(m1 - 1)
                        ' A blank cell is DBNull, not Single, so it is skipped and the earlier
                        ' value at that field stays.
                        If TypeOf rowA(0) Is Single Then
                            ee(ijoe(nodo) + 4 + m1) = rowA(0)
                        End If
                        If TypeOf rowA(1) Is Single Then
                            ee(ijoe(nodo) + 14 + m1) = rowA(1)
                        End If
                        If TypeOf rowA(2) Is Single Then
                            ee(ijoe(nodo) + 24 + m1) = rowA(2)
                        End If
                    Next m1
                ElseIf ki < 3 Then
                    ShowMsg("Нужни са най-малко 3 точки за помпената характеристика.", ShowMsgImage.Alert, "Грешка")
                Else
                    ee(ijoe(nodo) + 4) = myDataTable2.Rows.Count
                    rows2 = myDataTable2.Select(Nothing, Nothing, DataViewRowState.CurrentRows)
                    For m2 = 1 To ee(ijoe(nodo) + 4)
                        rowA = rows2(m2 - 1)
                        If TypeOf rowA(0) Is Single Then
                            ee(ijoe(nodo) + 4 + m2) = rowA(0)
                        End If
                        If TypeOf rowA(1) Is Single Then
                            ee(ijoe(nodo) + 14 + m2) = rowA(1)
                        End If
                        If TypeOf rowA(2) Is Single Then
                            ee(ijoe(nodo) + 24 + m2) = rowA(2)
                        End If
                    Next m2
                End If

                j = myDataTable2.Rows.Count
                If j > 10 Then
                    ShowMsg("Не може да се дадат над 10 точки за помпената характеристика.", ShowMsgImage.Alert, "Грешка")
                    ee(ijoe(nodo) + 4) = 10
                    rows3 = myDataTable2.Select(Nothing, Nothing, DataViewRowState.CurrentRows)
                    For m3 = 1 To ee(ijoe(nodo) + 4)
                        rowA = rows3(m3 - 1)
                        If TypeOf rowA(0) Is Single Then
                            ee(ijoe(nodo) + 4 + m3) = rowA(0)
                        End If
                        If TypeOf rowA(1) Is Single Then
                            ee(ijoe(nodo) + 14 + m3) = rowA(1)
                        End If
                        If TypeOf rowA(2) Is Single Then
                            ee(ijoe(nodo) + 24 + m3) = rowA(2)
                        End If
                    Next m3
                ElseIf j < 3 Then
                    ShowMsg("Нужни са най-малко 3 точки за помпената характеристика.", ShowMsgImage.Alert, "Грешка")
                Else
                    ee(ijoe(nodo) + 4) = myDataTable2.Rows.Count
                    rows4 = myDataTable2.Select(Nothing, Nothing, DataViewRowState.CurrentRows)
                    For m4 = 1 To ee(ijoe(nodo) + 4)
                        rowA = rows4(m4 - 1)
                        If TypeOf rowA(0) Is Single Then
                            ee(ijoe(nodo) + 4 + m4) = rowA(0)
                        End If
                        If TypeOf rowA(1) Is Single Then
                            ee(ijoe(nodo) + 14 + m4) = rowA(1)
                        End If
                        If TypeOf rowA(2) Is Single Then
                            ee(ijoe(nodo) + 24 + m4) = rowA(2)
                        End If
                    Next m4
                End If

            Case Else
                ' Generic mapping for the remaining types, such as 1 to 6, 8, 10, 11, 25 to 27,
                ' 34, 35 and 40: row j - 1 goes to offset nfe(tnudo(nodo), j). For type 35, nfe
                ' reverses the order, so row 0 goes to field 6 and row 1 to field 5.
                For j = 1 To cden(tnudo(nodo))
                    ee(ijoe(nodo) + nfe(tnudo(nodo), j)) = Val(DataGridView2.Rows(j - 1).Cells(1).Value)
                Next j
        End Select
        ' Set on every leave, even when nothing was edited.
        HuboCambios = True

    End Sub

    'Curva de la bomba--------------------------------------------------------

    Private Sub DataGridView3_CurrentCellChanged(sender As Object, e As EventArgs) Handles DataGridView3.CurrentCellChanged

        ' Warns on each cell move while the grid holds more than 10 points, not counting the
        ' new-row line; it removes none of them.
        If DataGridView3.Rows.Cast(Of DataGridViewRow)().Count(Function(fila) Not fila.IsNewRow) > 10 Then
            ShowMsg("Не може да се дадат над 10 точки за помпената характеристика.", ShowMsgImage.Alert, "Грешка")
        End If

    End Sub

    ''' <summary>
    ''' Copies the curve grid into myDataTable2 and, for pump types, into the node's curve fields in
    ''' ee, with the same 3 to 10 point rule as DataGridView2_Leave.
    ''' </summary>
    Private Sub DataGridView3_Leave(sender As Object, e As EventArgs) Handles DataGridView3.Leave

        Dim k As Integer
        Dim rowA As DataRow
        Dim rows1() As DataRow
        Dim m1 As Single
        Dim rows2() As DataRow
        Dim m2 As Single

        ' The points of the unbound grid (PorTipoDeNodo), without its new-row line, are the curve.
        ' A cell whose editor was left empty holds "" in Mono; it goes in as DBNull.
        myDataTable2.Clear()
        For Each fila As DataGridViewRow In DataGridView3.Rows
            ' Rows.Add with an array fills column k from cell k, so the grid's cells must be in
            ' the order flow, head, efficiency, as in myDataTable2.
            If Not fila.IsNewRow Then myDataTable2.Rows.Add(fila.Cells.Cast(Of DataGridViewCell)().Select(Function(c) If(Equals(c.Value, ""), DBNull.Value, c.Value)).ToArray())
        Next

        ' Only pump types store the curve in ee; for other types the table is refilled and ee is
        ' left alone.
        Select Case tnudo(nodo)

            Case 13 To 24, 32, 48
                ' The layout is the same as in DataGridView2_Leave: count at 4, flows at 5 to 14,
                ' heads at 15 to 24, efficiencies at 25 to 34.
                k = myDataTable2.Rows.Count
                If k > 10 Then
                    ShowMsg("Не може да се дадат над 10 точки за помпената характеристика.", ShowMsgImage.Alert, "Грешка")
                    ee(ijoe(nodo) + 4) = 10
                    rows1 = myDataTable2.Select(Nothing, Nothing, DataViewRowState.CurrentRows)
                    For m1 = 1 To ee(ijoe(nodo) + 4)
                        rowA = rows1(m1 - 1)
                        If TypeOf rowA(0) Is Single Then
                            ee(ijoe(nodo) + 4 + m1) = rowA(0)
                        End If
                        If TypeOf rowA(1) Is Single Then
                            ee(ijoe(nodo) + 14 + m1) = rowA(1)
                        End If
                        If TypeOf rowA(2) Is Single Then
                            ee(ijoe(nodo) + 24 + m1) = rowA(2)
                        End If
                    Next m1
                ElseIf k < 3 Then
                    ShowMsg("Нужни са най-малко 3 точки за помпената характеристика.", ShowMsgImage.Alert, "Грешка")
                Else
                    ee(ijoe(nodo) + 4) = myDataTable2.Rows.Count
                    rows2 = myDataTable2.Select(Nothing, Nothing, DataViewRowState.CurrentRows)
                    For m2 = 1 To ee(ijoe(nodo) + 4)
                        rowA = rows2(m2 - 1)
                        If TypeOf rowA(0) Is Single Then
                            ee(ijoe(nodo) + 4 + m2) = rowA(0)
                        End If
                        If TypeOf rowA(1) Is Single Then
                            ee(ijoe(nodo) + 14 + m2) = rowA(1)
                        End If
                        If TypeOf rowA(2) Is Single Then
                            ee(ijoe(nodo) + 24 + m2) = rowA(2)
                        End If
                    Next m2
                End If
        End Select
        ' Set on every leave, for non-pump types too.
        HuboCambios = True

    End Sub

    ''' <summary>
    ''' Fills DataGridView2 with node i's labelled values and, for pump types, DataGridView3 with
    ''' its curve. The cden and nfe tables are rebuilt before use on each call and hold the same
    ''' values every time. DataGridView2_Leave relies on them and on the grid rows being in the
    ''' order added here.
    ''' </summary>
    Public Sub PorTipoDeNodo(i As Object)

        Dim cb As DataGridViewComboBoxCell
        Dim j As Integer
        Dim jj As Int16
        Dim row As DataRow

        ' Type 1: the loops give rows 2 and 3 offsets 1 and 2 and rows 5 to 10 offsets 3 to 8.
        ' Rows 1, 4 and 9 are then set to 18, 36 and 23, the last replacing the 7 the loop gave.
        ' So its rows read fields 18, 1, 2, 36, 3, 4, 5, 6, 23, 8.
        cden(0) = 0
        cden(1) = 10
        For j = 2 To 3
            nfe(1, j) = j - 1
        Next j

        For j = 5 To 10
            nfe(1, j) = j - 2
        Next j
        nfe(1, 1) = 18
        nfe(1, 4) = 36
        nfe(1, 9) = 23

        ' Type 2 rows read fields 1, 2, 36, 3, 5, 6; type 3 rows read 1, 2, 3, 12.
        cden(2) = 6

        nfe(2, 1) = 1
        nfe(2, 2) = 2
        nfe(2, 3) = 36
        nfe(2, 4) = 3
        nfe(2, 5) = 5
        nfe(2, 6) = 6

        cden(3) = 4

        nfe(3, 1) = 1
        nfe(3, 2) = 2
        nfe(3, 3) = 3
        nfe(3, 4) = 12

        cden(4) = 6
        For j = 1 To 6
            nfe(4, j) = j
        Next j
        For j = 5 To 6
            cden(j) = 2
            nfe(j, 1) = 1
            nfe(j, 2) = 2
        Next j

        cden(7) = 1
        nfe(7, 1) = 1

        cden(8) = 0

        cden(9) = 3
        nfe(9, 1) = 1
        nfe(9, 2) = 2
        nfe(9, 3) = 3

        For j = 10 To 11

            cden(j) = 4
            For jj = 1 To 4

                nfe(j, jj) = jj

            Next


        Next j

        ' Type 12: rows 1 to 4 are fields 1 to 4, as in types 10 and 11, and rows 5 to 7 are the
        ' valve fields 7 to 9, which type 9 keeps at 1 to 3. CambiarTipoDeNodo moves them when the
        ' type changes between 9 and 12.
        cden(12) = 7
        For j = 1 To 4
            nfe(12, j) = j
        Next j
        For j = 5 To 7
            nfe(12, j) = j + 2
        Next j

        cden(13) = 6 'bomba
        cden(14) = 6
        ' Pump types 13 to 24 all share rows 1 to 6 at 1, 2, 3, 35, 36, 37. The gap at 4 to 34
        ' holds the curve count and points, which DataGridView3 shows instead of rows here.
        For j = 13 To 24
            nfe(j, 1) = 1
            nfe(j, 2) = 2
            nfe(j, 3) = 3
            nfe(j, 4) = 35
            nfe(j, 5) = 36
            nfe(j, 6) = 37
        Next j

        cden(15) = 7
        nfe(15, 7) = 38

        cden(16) = 10
        nfe(16, 7) = 38
        nfe(16, 8) = 39

        ' Types 17 and 18 add rows 7 to 16 at 68, 38, 39, 71 and 40 to 45.
        For j = 17 To 18
            cden(j) = 16
            nfe(j, 7) = 68

            For jj = 8 To 9
                nfe(j, jj) = jj + 30
            Next jj

            nfe(j, 10) = 71

            For jj = 11 To 16
                nfe(j, jj) = jj + 29
            Next jj
        Next j

        ' Types 19 and 20 add rows 7 to 12 at 38, 39, 71, 41, 42, 43.
        For j = 19 To 20
            cden(j) = 12

            For jj = 7 To 8
                nfe(j, jj) = jj + 31
            Next jj

            nfe(j, 9) = 71

            For jj = 10 To 12
                nfe(j, jj) = jj + 31
            Next jj
        Next j

        cden(21) = 10

        For jj = 7 To 10
            nfe(21, jj) = jj + 31
        Next jj

        cden(22) = 12

        For jj = 7 To 12
            nfe(22, jj) = jj + 31
        Next jj

        For j = 23 To 24
            cden(j) = 10
            For jj = 7 To 10
                nfe(j, jj) = jj + 31
            Next jj
        Next j

        ' Turbine types 25 to 27 read fields 1 to 6, 8 to 11 and 21; type 27 adds rows 12 and 13
        ' at 14 and 13.
        cden(25) = 11
        cden(26) = 11
        cden(27) = 13

        For j = 25 To 27
            For jj = 1 To 6
                nfe(j, jj) = jj
            Next jj
            nfe(j, 7) = 8
            nfe(j, 8) = 9
            nfe(j, 9) = 10
            nfe(j, 10) = 11
            nfe(j, 11) = 21
        Next j
        nfe(27, 12) = 14
        nfe(27, 13) = 13

        ' Types given no count here, such as 28 and 41 to 47, keep the 0 the array starts with and
        ' show no rows.
        cden(29) = 0
        cden(30) = 0
        cden(31) = 0

        cden(32) = 5
        nfe(32, 1) = 1
        nfe(32, 2) = 2
        nfe(32, 3) = 3
        nfe(32, 4) = 35
        nfe(32, 5) = 36

        cden(33) = 0

        cden(34) = 1
        nfe(34, 1) = 1

        ' Type 35 reads field 6 in row 1 and field 5 in row 2.
        cden(35) = 2
        nfe(35, 1) = 6
        nfe(35, 2) = 5

        cden(36) = 0
        cden(37) = 0
        cden(38) = 0
        cden(39) = 0

        cden(40) = 6
        nfe(40, 1) = 1
        nfe(40, 2) = 2
        nfe(40, 3) = 3
        nfe(40, 4) = 4
        nfe(40, 5) = 7
        nfe(40, 6) = 8

        ' Type 48: rows 1 to 5 read the same fields as type 32, then 38 and 39; its eighth row,
        ' the closure diagram button, has no offset.
        cden(48) = 8
        nfe(48, 1) = 1
        nfe(48, 2) = 2
        nfe(48, 3) = 3
        nfe(48, 4) = 35
        nfe(48, 5) = 36
        nfe(48, 6) = 38
        nfe(48, 7) = 39
        ' grid view 2


        DataGridView3.Enabled = False

        ' j is the offset just before node i's block, so field f of the node is ee(j + f).
        j = ijoe(i)

        ' A single combo box cell with the tvalvula entries, placed below in the valve type row of
        ' types 9, 12, 16 and 48. The stored value is a 1-based index into tvalvula, and 0 shows
        ' the first entry.
        cb = New DataGridViewComboBoxCell()
        cb.Items.AddRange(tvalvula)

        For jj = 1 To cden(tnudo(i))
            ' Str writes a period as the decimal separator and a leading space for non-negative
            ' values, whatever the culture, as Val in the Leave handler reads it back. Grid row
            ' jj - 1 holds nfe row jj, which the Leave handler relies on.
            DataGridView2.Rows.Add(Texto(tnudo(i), jj), Str(ee(j + nfe(tnudo(i), jj))))
        Next jj

        ' Rows that hold a valve type or open another form get their text cell replaced by a combo
        ' box or a button. DataGridView2_CellClick reacts to the button rows by index, and
        ' DataGridView2_Leave reads the combo rows and skips the button rows.
        Select Case tnudo(i)
            Case 9
                DataGridView2.Rows(0).Cells(1) = cb
                If ee(j + 1) > 0 Then
                    cb.Value = tvalvula(ee(j + 1) - 1)
                Else
                    cb.Value = tvalvula(0)
                End If
                Dim cellcbb As New DataGridViewButtonCell
                DataGridView2.Rows(2).Cells(1) = cellcbb
            Case 12
                DataGridView2.Rows(4).Cells(1) = cb

                If (ee(j + 7) > 0) Then
                    cb.Value = tvalvula(ee(j + 7) - 1)
                Else
                    cb.Value = tvalvula(0)
                End If

                Dim cellcbb As New DataGridViewButtonCell
                DataGridView2.Rows(6).Cells(1) = cellcbb

            Case 13 To 24, 32, 48

                If tnudo(i) = 16 Then
                    DataGridView2.Rows(7).Cells(1) = cb

                    ' Type 16 accepts the indices 1 to 7 of tvalvula here. Anything else shows
                    ' the first valve type.
                    If ((ee(j + 39) > 0) And (ee(j + 39) < 8)) Then
                        cb.Value = tvalvula(ee(j + 39) - 1)
                    Else
                        cb.Value = tvalvula(0)
                    End If

                    ' Row 8, the closure diagram, becomes a button; type 16's rows 9 and 10 in nfe
                    ' numbering have no offset set.
                    Dim CellCbb As New DataGridViewButtonCell
                    DataGridView2.Rows(8).Cells(1) = CellCbb
                    ' Row 9 opens the four-quadrant curves (DataGridView2_CellClick).
                    DataGridView2.Rows(9).Cells(1) = New DataGridViewButtonCell

                End If
                If tnudo(i) = 48 Then
                    DataGridView2.Rows(6).Cells(1) = cb

                    If (ee(j + 39) > 0) Then
                        cb.Value = tvalvula(ee(j + 39) - 1)
                    Else
                        cb.Value = tvalvula(0)
                    End If

                    Dim cellcbb As New DataGridViewButtonCell
                    DataGridView2.Rows(7).Cells(1) = cellcbb

                End If

                DataGridView3.Rows.Clear()
                DataGridView3.Columns.Clear()
                DataGridView3.AllowUserToAddRows = True

                ' A stored count of 3 or more loads that many points from the curve fields.
                ' Otherwise three blank rows are offered, the fewest that DataGridView2_Leave and
                ' DataGridView3_Leave accept.
                If ee(j + 4) > 2 Then
                    For jj = 1 To CShort(ee(j + 4))
                        row = myDataTable2.NewRow()
                        row("Дебит (л/с)") = ee(j + 4 + jj)
                        row("Напор (м)") = ee(j + 14 + jj)
                        row("КПД (%)") = ee(j + 24 + jj)
                        myDataTable2.Rows.Add(row)
                    Next jj
                Else
                    For jj = 1 To 3
                        row = myDataTable2.NewRow()
                        myDataTable2.Rows.Add(row)
                    Next jj
                End If

                ' The curve grid is unbound: filled here from myDataTable2 and read back into it by
                ' DataGridView3_Leave.
                LlenarSinEnlace(DataGridView3, myDataTable2)
                ' While adding is allowed, RowCount includes the new-row line, so 10 loaded points
                ' give 11 and adding is switched off.
                If DataGridView3.RowCount > 10 Then
                    DataGridView3.AllowUserToAddRows = False
                End If

            ' Non-pump types show no curve columns or rows.
            Case Else
                DataGridView3.Rows.Clear()
                DataGridView3.Columns.Clear()
                DataGridView1.Refresh()

        End Select

        DataGridView3.Enabled = True
        DataGridView3.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

    End Sub

    ''' <summary>
    ''' Opens Form14 for the button rows that PorTipoDeNodo placed: type 9 row 2 and type 12 row 6
    ''' (closure diagram), type 16 rows 8 and 9, and type 48 row 7. For types 16 and 48 the clicked
    ''' row is first stored in RowIndex.
    ''' </summary>
    Private Sub DataGridView2_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView2.CellClick

        Dim ans As DialogResult

        Select Case tnudo(nodo)
            Case 9 'v9
                If e.RowIndex = 2 Then
                    Form14.Show()
                End If

            Case 12 'v12
                If e.RowIndex = 6 Then
                    Form14.Show()
                End If


            Case 16
                RowIndex = e.RowIndex

                If RowIndex = 9 Then
                    ' Row 9 of type 16: with CurvasWHT empty, the user is asked whether to use
                    ' predefined general characteristics. Yes leaves without opening anything; No
                    ' warns that the curves must cover the whole range from 0 to 2π and then opens
                    ' Form14.
                    If CurvasWHT.Count = 0 Then

                        ans = ShowMsg("Няма файл с четириквадратни характеристики на помпата." & vbCrLf & vbCrLf & _
                        "Можете да ги въведете тук или да оставите системата да използва предопределени общи характеристики.", _
                         "Желаете ли системата да използва предопределени общи характеристики?", ShowMsgImage.Confirm, "Предупреждение")
                        If ans = DialogResult.Yes Then

                            Exit Sub

                        Else

                            ShowMsg("Трябва да въведете характеристиките в целия интервал от 0 до 2 пи.", ShowMsgImage.Alert, "Предупреждение")

                            Form14.Show()

                        End If

                    Else

                        Form14.Show()

                    End If

                ElseIf RowIndex = 8 Then
                    Form14.Show()
                End If

            Case 48
                RowIndex = e.RowIndex
                If e.RowIndex = 7 Then
                    Form14.Show()
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Shows the list of node type codes with a short description of each; the numbers are the
    ''' codes that the Select Case blocks in this form test.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        ShowMsg("Тип 0   ВЪЗЕЛ БЕЗ СЪОРЪЖЕНИЕ. Представя обща точка на два или повече тръбни участъка, или краен възел." & vbNewLine & _
                "Тип 1   ВИНДКЕСЕЛ" & vbNewLine & _
                "Тип 2   ВОДНА КУЛА" & vbNewLine & _
                "Тип 3   ОТКРИТ РЕЗЕРВОАР ЗА ВПУСКАНЕ НА ВОДА. Предотвратява разкъсване на водната струя. Снабден с обратна клапа, има свободното водно ниво по-ниско от онова отговарящо на напора." & vbNewLine & _
                "Тип 4   ЗАТВОРЕН РЕЗЕРВОАР ЗА ВПУСКАНЕ НА ВОДА. Затворен обем снабден с въздушници. Предотвратява разкъсване на водната струя." & vbNewLine & _
                "Тип 5   ВЪЗДУШНИК ЗА ВПУСКАНЕ И ИЗПУСКАНЕ НА ВЪЗДУХ" & vbNewLine & _
                "Тип 6   ВЪЗДУШНИК ЗА ВПУСКАНЕ И ЗАДЪРЖАНЕ  НА ВЪЗДУХ" & vbNewLine & _
                "Тип 7   ГОЛЯМ РЕЗЕРВОАР ИЛИ СВОБОДНО ИЗТИЧАНЕ В АТМОСФЕРАТА. От хидравлична гледна точка, представя възел в който напора не се променя по време на хидравличния удар." & vbNewLine & _
                "Тип 8   ИЗТИЧАНЕ ПРЕЗ ОТВОР ИЛИ НАСТАВКА. От хидравлична гледна точка, изтичане под налягане в атмосферата." & vbNewLine & _
                "Тип 9   СПИРАТЕЛЕН КРАН РАЗПОЛОЖЕН ПРЕД ИЗТИЧАНЕ ПРЕЗ ОТВОР ИЛИ НАСТАВКА." & vbNewLine & _
                "Тип 10   УДАРОУБИВАТЕЛ/УДАРОГАСИТЕЛ. Разликата между двата се определя от налягането на задействане." & vbNewLine & _
                "Тип 11   УДАРОУБИВАТЕЛ РАЗПОЛОЖЕН ПРЕД ИЗТИЧАНЕ ПРЕЗ ОТВОР ИЛИ НАСТАВКА" & vbNewLine & _
                "Тип 12   СПИРАТЕЛЕН КРАН И УДАРОУБИВАТЕЛ РАЗПОЛОЖЕНИ ПРЕД ИЗТИЧАНЕ ПРЕЗ ОТВОР ИЛИ НАСТАВКА" & vbNewLine & _
                "Тип 13   РАБОТЕЩА ПОМПА (Не променя своите обороти по време на худравличния удар)" & vbNewLine & _
                "Тип 14   СПИРАЩА ПОМПА (съоръжена с обратна клапа)" & vbNewLine & _
                "Тип 15   СПИРАЩА ПОМПА С БАЙПАС (съоръжена с обратна клапа и обходна линия (БАЙПАС) на тази обратна клапа." & vbNewLine & _
                "Тип 16   СПИРАЩА ПОМПА С ПРОГРАМИРУЕМ ЗАТВОРЕН ОРГАН" & vbNewLine & _
                "Тип 17   РАБОТЕЩА ПОМПА, С ВИНДКЕСЕЛ" & vbNewLine & _
                "Тип 18   СПИРАЩА ПОМПА, С ВИНДКЕСЕЛ" & vbNewLine & _
                "Тип 19   РАБОТЕЩА ПОМПА, С ВОДНА КУЛА" & vbNewLine & _
                "Тип 20   СПИРАЩА ПОМПА, С ВОДНА КУЛА" & vbNewLine & _
                "Тип 21   СПИРАЩА ПОМПА, С ОТКРИТ РЕЗЕРВОАР ЗА ВПУСКАНЕ НА ВОДА" & vbNewLine & _
                "Тип 22   СПИРАЩА ПОМПА, СЪС ЗАТВОРЕН РЕЗЕРВОАР ЗА ВПУСКАНЕ НА ВОДА" & vbNewLine & _
                "Тип 23   РАБОТЕЩА ПОМПА, С УДАРОУБИВАТЕЛ" & vbNewLine & _
                "Тип 24   СПИРАЩА ПОМПА, С УДАРОУБИВАТЕЛ" & vbNewLine & _
                "Тип 25   ВЕЦ ПРИ ЗАТВАРЯНЕ НА НАПРАВЛЯВАЩИЯ АПАРАТ" & vbNewLine & _
                "Тип 26   ВЕЦ ПРИ АВАРИЙНО ИЗКЛЮЧВАНЕ НА ГЕНЕРАТОРА ОТ МРЕЖАТА" & vbNewLine & _
                "Тип 27   ВЕЦ ПРИ ОТВАРЯНЕ НА НАПРАВЛЯВАЩИЯ АПАРАТ" & vbNewLine & _
                "Тип 28   Запазен за други цели" & vbNewLine & _
                "Тип 29   Запазен за други цели" & vbNewLine & _
                "Тип 30   Запазен за други цели" & vbNewLine & _
                "Тип 31   Запазен за други цели" & vbNewLine & _
                "Тип 32   СПИРАЩА ВЪТРЕШНА ПОМПА (съоръжена с обратна клапа). Използва се когато помпата получава вода от един тръбопровод. Такива са случаите на помпена станция с дълга смукателна тръба или помпи разположени в серия (booster pump). Помпата трябва да се представи като участък Тип 4 на който първия възел да бъде Тип 32." & vbNewLine & _
                "Тип 33   Запазен за други цели" & vbNewLine & _
                "Тип 34   НЕПРОМЕНЯЩА СЕ ПО ВРЕМЕ НА ХИДРАВЛИЧНИЯ УДАР КОНСУМАЦИЯ НА ВОДА" & vbNewLine & _
                "Тип 40   ОТВАРЯНЕ НА СПИРАТЕЛЕН КРАН" & vbNewLine & _
                "Тип 48   СПИРАЩА ВЪТРЕШНА ПОМПА С ПРОГРАМИРУЕМ ЗАТВОРЕН ОРГАН", ShowMsgImage.Info, "ТИПОВЕ ВЪЗЛИ")

    End Sub

    Private Sub DataGridView3_RowLeave(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView3.RowLeave
        ' RowCount counts the new-row line: 11 points plus that line give 12. The line goes once
        ' the move has ended (QuitarFilaNueva): Mono's DataGridView ends the program when the row
        ' being entered is removed during the move.
        If DataGridView3.RowCount > 11 Then
            ' Removing before adding keeps a single subscription, so several row leaves before the
            ' program goes idle still queue QuitarFilaNueva only once.
            RemoveHandler Application.Idle, AddressOf QuitarFilaNueva
            AddHandler Application.Idle, AddressOf QuitarFilaNueva
        End If
    End Sub

    ' Runs when the program is idle and no message is open over the form; the over-10-points
    ' warning that CurrentCellChanged shows during the move lets other queued work run inside it.
    Private Sub QuitarFilaNueva(sender As Object, e As EventArgs)
        If Not Me.Enabled Then Return
        ' Unsubscribed before the call so that it runs once per request; when it returns early,
        ' the subscription stays and it tries again at the next idle.
        RemoveHandler Application.Idle, AddressOf QuitarFilaNueva
        CerrarFilaNueva(Me.DataGridView3)
    End Sub

End Class
