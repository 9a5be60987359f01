''' <summary>
''' A dialog that shows and edits a two- or three-column table for the current node, chosen by
''' tnudo(nodo) and, for kinds 16 and 48, by RowIndex. Form14_Load fills DataGridView2 from the
''' values stored at offsets from ijoe(nodo), or from the first array in CurvasWHT. Button2_Click
''' first checks for blank cells, then writes the rows back to the same places and closes. Load and
''' OK must agree on each offset, so changing the layout for one kind means changing both handlers.
''' Button1 closes without storing anything.
''' </summary>
Public Class Form14

    ''' <summary>
    ''' OK handler: nothing is written unless every checked cell holds a value, and the write
    ''' follows the same case split as Form14_Load.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        Dim contavacio As Integer = 0

        ' Rows.Count includes the grid's last row. All loops below stop at conta - 1, so that row,
        ' which is the empty new-entry row when the grid allows adding rows, is never read. With 3
        ' filled rows plus the new row, conta is 4.
        Dim conta As Short = DataGridView2.Rows.Count

        ' Only columns 0 and 1 are checked here, including for the three-column tables. Each empty
        ' cell adds 1, so a single blank row counts 2.
        For i = 1 To conta - 1
            If DataGridView2.Rows(i - 1).Cells(0).Value = Nothing Then
                contavacio = contavacio + 1
            End If
            If DataGridView2.Rows(i - 1).Cells(1).Value = Nothing Then
                contavacio = contavacio + 1
            End If
        Next

        ' Any blank cell skips every write below, so stored values are changed all at once or not
        ' at all.
        If contavacio = 0 Then
            Dim Ind_dat_val_nud_ini As Integer
            Dim j As Short

            ' The base index comes from ijoe(nodo), the same value Form14_Load uses, so each
            ' offset below points at the value that was shown.
            Ind_dat_val_nud_ini = ijoe(nodo)
            Select Case tnudo(nodo)
                Case 9
                    ' The count is written before the pairs. Val reads the period that Load's Str
                    ' writes in any culture, and a cell that is not a number as 0.
                    ee(Ind_dat_val_nud_ini + 3) = conta - 1
                    For j = 1 To conta - 1
                        ' The pairs start at base + 8, since j starts at 1. With three rows, time
                        ' and opening go to base+8/9, base+10/11 and base+12/13, and base+3 gets
                        ' 3.
                        ee(Ind_dat_val_nud_ini + 6 + j * 2) = Val(DataGridView2.Rows(j - 1).Cells(0).Value)
                        ee(Ind_dat_val_nud_ini + 7 + j * 2) = Val(DataGridView2.Rows(j - 1).Cells(1).Value)
                    Next
                Case 12
                    ' Kind 12 uses the same pair layout shifted: the count goes at base + 9 and
                    ' the pairs start at base + 12.
                    ee(Ind_dat_val_nud_ini + 9) = conta - 1
                    For j = 1 To conta - 1
                        ee(Ind_dat_val_nud_ini + 10 + j * 2) = Val(DataGridView2.Rows(j - 1).Cells(0).Value)
                        ee(Ind_dat_val_nud_ini + 11 + j * 2) = Val(DataGridView2.Rows(j - 1).Cells(1).Value)
                    Next

                Case 16 ' valvula de seguridad

                    ' For kind 16, RowIndex picks the table. Row 8 is stored as pairs at fixed
                    ' offsets, and row 9 is stored as a three-column array in CurvasWHT. Any other
                    ' RowIndex writes nothing but still closes the dialog.
                    Select Case RowIndex
                        Case 8 ' para el caso de valvula de seguridad tipo ley de apertura/cierre. válvulas TIPO A

                            ' The count goes at base + 40 and the pairs start at base + 56. With
                            ' two rows they fill base+56 to base+59.
                            ee(Ind_dat_val_nud_ini + 40) = conta - 1
                            For j = 1 To conta - 1
                                ee(Ind_dat_val_nud_ini + 54 + j * 2) = Val(DataGridView2.Rows(j - 1).Cells(0).Value)
                                ee(Ind_dat_val_nud_ini + 55 + j * 2) = Val(DataGridView2.Rows(j - 1).Cells(1).Value)
                            Next
                        Case 9
                            ' para el caso de valvula de seguridad tipo ley de inicio de apertura/cierre. válvulas TIPO B
                            If DataGridView2.Rows.Count > 0 Then
                                ' The first bound is Rows.Count - 1, so the array has one row per
                                ' grid row. With two filled rows plus the new row, PDC is 3 by 3.
                                ' The loop fills array rows 1 and 2 from grid rows 0 and 1, and
                                ' array row 0 stays at zeros.
                                Dim PDC(DataGridView2.Rows.Count - 1, 2) As Double
                                Dim i As Integer
                                For i = 1 To DataGridView2.Rows.Count - 1
                                    ' la primera fila la guardamos en la posición 0
                                    '  de la matriz, que esta reservada para esta tabla
                                    PDC(i, 0) = Val(DataGridView2.Rows(i - 1).Cells(0).Value)
                                    PDC(i, 1) = Val(DataGridView2.Rows(i - 1).Cells(1).Value)
                                    ' Column 2 is not covered by the blank check above, so an
                                    ' empty third cell is stored as 0.
                                    PDC(i, 2) = Val(DataGridView2.Rows(i - 1).Cells(2).Value)
                                Next
                                ' Only slot 0 of CurvasWHT is used. It is added the first time and
                                ' replaced afterwards, so the list never grows past one entry from
                                ' this form. Kinds 16 and 48 share that slot.
                                If CurvasWHT.Count = 0 Then
                                    CurvasWHT.Add(PDC)
                                Else
                                    CurvasWHT(0) = PDC
                                End If
                            End If
                    End Select
                ' Kind 48 repeats kind 16 with the row numbers shifted down by one. Row 7 uses the
                ' pair layout at base + 40 and base + 56, and row 8 uses the CurvasWHT table.
                Case 48

                    Select Case RowIndex
                        Case 7 ' para el caso de valvula de seguridad tipo ley de apertura/cierre. válvulas TIPO A

                            ee(Ind_dat_val_nud_ini + 40) = conta - 1
                            For j = 1 To conta - 1
                                ee(Ind_dat_val_nud_ini + 54 + j * 2) = Val(DataGridView2.Rows(j - 1).Cells(0).Value)
                                ee(Ind_dat_val_nud_ini + 55 + j * 2) = Val(DataGridView2.Rows(j - 1).Cells(1).Value)
                            Next
                        Case 8
                            ' para el caso de valvula de seguridad tipo ley de inicio de apertura/cierre. válvulas TIPO B
                            If DataGridView2.Rows.Count > 0 Then
                                Dim PDC(DataGridView2.Rows.Count - 1, 2) As Double
                                Dim i As Integer
                                For i = 1 To DataGridView2.Rows.Count - 1
                                    ' la primera fila la guardamos en la posición 0
                                    '  de la matriz, que esta reservada para esta tabla
                                    PDC(i, 0) = Val(DataGridView2.Rows(i - 1).Cells(0).Value)
                                    PDC(i, 1) = Val(DataGridView2.Rows(i - 1).Cells(1).Value)
                                    PDC(i, 2) = Val(DataGridView2.Rows(i - 1).Cells(2).Value)
                                Next
                                If CurvasWHT.Count = 0 Then
                                    CurvasWHT.Add(PDC)
                                Else
                                    CurvasWHT(0) = PDC
                                End If
                            End If

                    End Select
            End Select
            ' The form closes only after a complete write.
            Me.Close()
        Else
            ' The notice just returns, so the dialog stays open with its entries.
            ShowMsg("Има непопълнени данни." & vbLf & vbCr & "Попълнете всички данни", ShowMsgImage.Alert, "Некоректно")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Load sets up the columns for the table chosen by the same tnudo(nodo) and RowIndex cases as
    ''' OK, then adds one row per stored entry. Each value is converted with Str, so OK's Val reads
    ''' it back unchanged. If no case matches, the grid gets no columns.
    ''' </summary>
    Private Sub Form14_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        Dim Ind_dat_val_nud_ini As Integer
        Ind_dat_val_nud_ini = ijoe(nodo)
        Select Case tnudo(nodo)
            Case 9
                DataGridView2.ColumnCount = 2
                DataGridView2.Columns(0).Name = "Време"
                DataGridView2.Columns(1).Name = "Степен на отваряне (%)"
                DataGridView2.AutoResizeColumns()
                DataGridView2.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
                DataGridView2.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                DataGridView2.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
                DataGridView2.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
                DataGridView2.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
                DataGridView2.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
                ' A stored count of 0 adds no rows. Str puts a leading space before non-negative
                ' numbers and always uses a period as the decimal separator, as Val in OK reads.
                For i = 1 To ee(ijoe(nodo) + 3)
                    ' The loop bound is the count stored at base + 3, and row i reads base + 6 +
                    ' 2i and base + 7 + 2i. For i = 1 that is base+8 and base+9, the same cells OK
                    ' writes for j = 1.
                    DataGridView2.Rows.Add(Str(ee(Ind_dat_val_nud_ini + 6 + 2 * i)), Str(ee(Ind_dat_val_nud_ini + 7 + 2 * i)))
                Next
            Case 12
                DataGridView2.ColumnCount = 2
                DataGridView2.Columns(0).Name = "Време"
                DataGridView2.Columns(1).Name = "Степен на отваряне (%)"
                DataGridView2.AutoResizeColumns()
                DataGridView2.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
                DataGridView2.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                DataGridView2.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
                DataGridView2.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
                DataGridView2.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
                DataGridView2.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
                ' These offsets match OK's kind-12 branch: the count is at base + 9 and row 1 is
                ' at base+12/13.
                For i = 1 To ee(ijoe(nodo) + 9)
                    DataGridView2.Rows.Add(Str(ee(Ind_dat_val_nud_ini + 10 + 2 * i)), Str(ee(Ind_dat_val_nud_ini + 11 + 2 * i)))
                Next

            Case 16 ' en caso de válvula de seguridad
                Select Case RowIndex
                    Case 8 ' en el caso de válvula de seguridad de tipo LEY de apertura/cierre
                        DataGridView2.ColumnCount = 2
                        DataGridView2.Columns(0).Name = "Tiempo"
                        DataGridView2.Columns(1).Name = "Grado de apertura (%)"
                        DataGridView2.AutoResizeColumns()
                        DataGridView2.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
                        DataGridView2.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                        DataGridView2.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
                        DataGridView2.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
                        DataGridView2.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
                        DataGridView2.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable

                        ' The count at base + 40 bounds the loop. Row 1 reads base+56 and base+57,
                        ' matching OK's type-A layout.
                        For i = 1 To ee(ijoe(nodo) + 40)
                            DataGridView2.Rows.Add(Str(ee(Ind_dat_val_nud_ini + 54 + 2 * i)), Str(ee(Ind_dat_val_nud_ini + 55 + 2 * i)))
                        Next

                    Case 9 ' para en caso de válvula de seguridad de tipo LEY de inicio de apertura/cierre
                        DataGridView2.ColumnCount = 3
                        DataGridView2.Columns(0).Name = "Theta"
                        DataGridView2.Columns(1).Name = "WH"
                        DataGridView2.Columns(2).Name = "WM"
                        DataGridView2.AutoResizeColumns()
                        DataGridView2.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
                        DataGridView2.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
                        DataGridView2.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
                        DataGridView2.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
                        DataGridView2.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
                        DataGridView2.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
                        DataGridView2.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
                        DataGridView2.Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
                        ' An empty CurvasWHT or a Nothing array in slot 0 leaves the grid with
                        ' headers only.
                        If CurvasWHT.Count > 0 Then
                            Dim PDC(,) As Double = CurvasWHT(0)
                            If PDC IsNot Nothing Then
                                ' Display starts at array row 1, the same row where OK begins
                                ' writing. Row 0 is never shown, and GetUpperBound(0) equals the
                                ' number of rows OK saved.
                                For i = 1 To PDC.GetUpperBound(0)
                                    DataGridView2.Rows.Add(Str(PDC(i, 0)), Str(PDC(i, 1)), Str(PDC(i, 2)))
                                Next

                            End If
                        End If
                End Select ' en caso de válvula de seguridad
            Case 48 ' en caso de válvula de descarga

                Select Case RowIndex
                    Case 7 ' en el caso de válvula de seguridad de tipo LEY de apertura/cierre
                        DataGridView2.ColumnCount = 2
                        DataGridView2.Columns(0).Name = "Tiempo"
                        DataGridView2.Columns(1).Name = "Grado de apertura (%)"
                        DataGridView2.AutoResizeColumns()
                        DataGridView2.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
                        DataGridView2.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                        DataGridView2.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
                        DataGridView2.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
                        DataGridView2.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
                        DataGridView2.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable

                        ' This has the same offsets as kind 16, row 8, so both kinds keep this
                        ' table in the same place relative to their base.
                        For i = 1 To ee(ijoe(nodo) + 40)
                            DataGridView2.Rows.Add(Str(ee(Ind_dat_val_nud_ini + 54 + 2 * i)), Str(ee(Ind_dat_val_nud_ini + 55 + 2 * i)))
                        Next

                    Case 8 ' en caso de válvula de descarga de cierre automático

                        DataGridView2.ColumnCount = 3
                        DataGridView2.Columns(0).Name = "Theta"
                        DataGridView2.Columns(1).Name = "WH"
                        DataGridView2.Columns(2).Name = "WM"
                        DataGridView2.AutoResizeColumns()
                        DataGridView2.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
                        DataGridView2.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
                        DataGridView2.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
                        DataGridView2.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
                        DataGridView2.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
                        DataGridView2.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
                        DataGridView2.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
                        DataGridView2.Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
                        If CurvasWHT.Count > 0 Then
                            Dim PDC(,) As Double = CurvasWHT(0)
                            If PDC IsNot Nothing Then
                                ' This reads the shared slot 0 of CurvasWHT, so the table saved
                                ' under kind 16, row 9 appears here too.
                                For i = 1 To PDC.GetUpperBound(0)
                                    DataGridView2.Rows.Add(Str(PDC(i, 0)), Str(PDC(i, 1)), Str(PDC(i, 2)))
                                Next
                            End If
                        End If
                End Select

        End Select

        ' AllCells sizes the columns while the rows are added. Switching to Fill at the end,
        ' whatever case ran, stretches the columns to the grid's width.
        DataGridView2.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

    End Sub

    ''' <summary>
    ''' Cancel closes without touching stored values or CurvasWHT.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub


End Class
