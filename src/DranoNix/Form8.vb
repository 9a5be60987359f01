''' <summary>
''' Builds one table of results in DataGrid1 from arrays held in Module1, and copies that table to
''' the clipboard. MostrarTablaValores fills the field myDataTable in one of three layouts chosen by
''' caso: for caso 1 and 4, one row per time step; for caso 2, 3 and 5, one row per point along one
''' segment or along the route in lista. Each layout ends by binding a table style whose MappingName
''' matches the table's name. For the route and segment layouts, ho is resized and passed to
''' CalcularHo before any row reads it. Button1_Click reads myDataTable back, so it has rows to copy
''' only after MostrarTablaValores has run.
''' </summary>
Public Class Form8
    ''' <summary>
    ''' Named "TablaValores" so that the table styles, whose MappingName is that same string, attach
    ''' to it. MostrarTablaValores fills it, and Button1_Click reads it back column by column and
    ''' row by row.
    ''' </summary>
    Dim myDataTable As New Data.DataTable("TablaValores")
    ''' <summary>
    ''' Indexed by node numbers taken from nudos. The three-element size it starts with is replaced
    ''' by the ReDim at the start of MostrarTablaValores, which gives it indices 0 to cnudo before
    ''' CalcularHo receives it.
    ''' </summary>
    Dim ho() As Single = New Single(2) {}

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds the columns and rows for n and binds them to DataGrid1. For caso 1 and 4, n is the
    ''' second index into grafico, qnt and revoluc, and nimpi(n) picks a node. For caso 2, 3 and 5,
    ''' n is a segment index, or ctramo + 1 for the whole route in lista. Columns are added to the
    ''' field table, so this runs once per form instance: a second call would add a second "№"
    ''' column, which a DataTable rejects.
    ''' </summary>
    Public Sub MostrarTablaValores(ByVal n As Integer)
        ' Runs before the error check, so ho has cnudo + 1 elements even when the method returns
        ' at once. ReDim without Preserve discards any values ho held before.
        ReDim ho(Module1.cnudo)
        ' When errores is positive, no columns or rows are built and DataGrid1 is not bound here.
        ' The return comes before CreateGraphics, so there is nothing yet to release.
        If Module1.errores > 0 Then Exit Sub
        ' One Graphics measures every column header below and is released at the end.
        Dim gr As Graphics = CreateGraphics()
        Dim c1, c2, tota As Single
        ' i and isgodn are Short, whose largest value is 32767; the time-step loop below limits
        ' its bound to fit them.
        Dim i, isgodn, kk As Short
        Dim ii, sgodn, j, ied As Integer
        ' aC_ID is reused: each block below points it at a new DataColumn before adding that
        ' column, so every column in the table is a separate object.
        Dim aC_ID As New DataColumn
        Dim aRow As DataRow
        With aC_ID
            ' "№" is read-only and unique, so the row numbers written in each branch must never
            ' repeat. They run i from 0 for caso 1 and 4, kk + 1 for a route and i + 1 for a
            ' single segment.
            .DataType = System.Type.GetType("System.Int32")
            .ColumnName = "№"
            .AutoIncrement = False
            .ReadOnly = True
            .Unique = True
        End With
        myDataTable.Columns.Add(aC_ID)
        Dim mystylenumero As New DataGridTextBoxColumn
        With mystylenumero
            .MappingName = "№"
            .HeaderText = "№"
            ' The width is measured from six digits rather than from the header text, so the
            ' number column is sized for values of up to six digits in the form's Font.
            .Width = gr.MeasureString("123456", Font).Width
            .Alignment = HorizontalAlignment.Right
        End With
        ' A caso other than 1 to 5 matches no Case: the table keeps only its "№" column, no style
        ' is bound and control goes straight to gr.Dispose.
        Select Case Module1.caso
            ' One row per time step for the node nimpi(n), with time, head and flow columns, plus
            ' a fourth column for some node types.
            Case 1, 4
                aC_ID = New DataColumn
                With aC_ID
                    .DataType = System.Type.GetType("System.Single")
                    .ColumnName = "Време (с)"
                    .AutoIncrement = False
                    .ReadOnly = False
                    .Unique = False
                End With
                myDataTable.Columns.Add(aC_ID)
                aC_ID = New DataColumn
                With aC_ID
                    .DataType = System.Type.GetType("System.Single")
                    .ColumnName = "Напор (м)"
                    .AutoIncrement = False
                    .ReadOnly = False
                    .Unique = False
                End With
                myDataTable.Columns.Add(aC_ID)
                aC_ID = New DataColumn
                With aC_ID
                    .DataType = System.Type.GetType("System.Single")
                    .ColumnName = "Дебит във възела (л/с)"
                    .AutoIncrement = False
                    .ReadOnly = False
                    .Unique = False
                End With
                myDataTable.Columns.Add(aC_ID)
                ' tnudo of node nimpi(n) decides whether an "Обороти/мин" column exists. The same
                ' code list appears three times in this branch: for the column, the row value and
                ' the style. All three lists must stay equal, or a row would write to a column
                ' that was never added, which DataRow rejects.
                Select Case Module1.tnudo(Module1.nimpi(n))
                    Case 14, 15, 16, 18, 20, 21, 22, 24, 26, 27, 32, 48
                        aC_ID = New DataColumn
                        With aC_ID
                            .DataType = System.Type.GetType("System.Single")
                            .ColumnName = "Обороти/мин"
                            .AutoIncrement = False
                            .ReadOnly = False
                            .Unique = False
                        End With
                        myDataTable.Columns.Add(aC_ID)
                End Select
                ' itg sets the last step index. With i a Short, a bound of 32767 would overflow i
                ' when Next raises it past the bound, so the bound stops at 32766. With itg = 100
                ' the loop makes 101 rows, for i = 0 to 100.
                If itg < 32766 Then
                    isgodn = itg
                Else
                    isgodn = 32766
                End If
                For i = 0 To isgodn
                    aRow = myDataTable.NewRow()
                    aRow("№") = i
                    ' Time is the step index times iinter: with iinter = 0.5, i = 4 gives 2.00.
                    ' Each value goes through ToString("N"), which rounds it to the culture's
                    ' default number of decimals, before it is stored in the Single column.
                    aRow("Време (с)") = (i * Module1.iinter).ToString("N") 'si bilo F 
                    ' grafico and qnt are read at row i and column n, so n selects which column of
                    ' those arrays this table shows.
                    aRow("Напор (м)") = Module1.grafico(i, n).ToString("N") 'si bilo F 
                    ' qnt is multiplied by 1000 before display, so 0.0125 is shown as 12.50.
                    aRow("Дебит във възела (л/с)") = (1000 * Module1.qnt(i, n)).ToString("N") 'si bilo F 
                    Select Case Module1.tnudo(Module1.nimpi(n))
                        Case 14, 15, 16, 18, 20, 21, 22, 24, 26, 27, 32, 48
                            ' ijoe gives an offset for node nimpi(n). The entry two places past
                            ' that offset in ee multiplies revoluc at step i and column n.
                            ied = Module1.ijoe(Module1.nimpi(n))
                            aRow("Обороти/мин") = (Module1.ee(ied + 2) * Module1.revoluc(i, n)).ToString("N") 'si bilo F 
                    End Select
                    myDataTable.Rows.Add(aRow)
                Next i
                ' The table style's MappingName must equal the table's name, and each column
                ' style's MappingName must equal a column name, or DataGrid1 does not apply it.
                ' Columns appear in the order their styles are added, starting with mystylenumero.
                Dim myTableStyle As New DataGridTableStyle
                With myTableStyle
                    .MappingName = "TablaValores"
                    .GridColumnStyles.Add(mystylenumero)
                End With
                Dim mystyletiempo As New DataGridTextBoxColumn
                With mystyletiempo
                    .MappingName = "Време (с)"
                    .HeaderText = "Време (с)"
                    ' The underscores around the header add their own width to the measurement,
                    ' leaving a margin on both sides of the header text. The other headers below
                    ' are measured the same way.
                    .Width = gr.MeasureString("_Време (с)_", Font).Width
                    .Alignment = HorizontalAlignment.Center
                End With
                myTableStyle.GridColumnStyles.Add(mystyletiempo)
                Dim mystylehead As New DataGridTextBoxColumn
                With mystylehead
                    .MappingName = "Напор (м)"
                    .HeaderText = "Напор (м)"
                    .Width = gr.MeasureString("_Напор (м)_", Font).Width
                    .Alignment = HorizontalAlignment.Center
                End With
                myTableStyle.GridColumnStyles.Add(mystylehead)
                Dim mystyleq As New DataGridTextBoxColumn
                With mystyleq
                    .MappingName = "Дебит във възела (л/с)"
                    .HeaderText = "Дебит във възела (л/с)"
                    .Width = gr.MeasureString("_Дебит във възела (л/с)_", Font).Width
                    .Alignment = HorizontalAlignment.Center
                End With
                myTableStyle.GridColumnStyles.Add(mystyleq)
                Select Case Module1.tnudo(Module1.nimpi(n))
                    Case 14, 15, 16, 18, 20, 21, 22, 24, 26, 27, 32, 48
                        Dim mystylevelocity As New DataGridTextBoxColumn
                        With mystylevelocity
                            .MappingName = "Обороти/мин"
                            .HeaderText = "Обороти/мин"
                            .Width = gr.MeasureString("_Обороти/мин_", Font).Width
                            .Alignment = HorizontalAlignment.Center
                        End With
                        myTableStyle.GridColumnStyles.Add(mystylevelocity)
                End Select
                DataGrid1.TableStyles.Add(myTableStyle)
                DataGrid1.DataSource = myDataTable
            ' One row per point, either along segment n or along every entry of lista joined end
            ' to end.
            Case 2
                aC_ID = New DataColumn
                With aC_ID
                    .DataType = System.Type.GetType("System.Single")
                    .ColumnName = "Метраж"
                    .AutoIncrement = False
                    .ReadOnly = False
                    .Unique = False
                End With
                myDataTable.Columns.Add(aC_ID)
                aC_ID = New DataColumn
                With aC_ID
                    .DataType = System.Type.GetType("System.Single")
                    .ColumnName = "Кота"
                    .AutoIncrement = False
                    .ReadOnly = False
                    .Unique = False
                End With
                myDataTable.Columns.Add(aC_ID)
                aC_ID = New DataColumn
                With aC_ID
                    .DataType = System.Type.GetType("System.Single")
                    .ColumnName = "Hо (м)"
                    .AutoIncrement = False
                    .ReadOnly = False
                    .Unique = False
                End With
                myDataTable.Columns.Add(aC_ID)
                aC_ID = New DataColumn
                With aC_ID
                    .DataType = System.Type.GetType("System.Single")
                    .ColumnName = "H макс. (м)"
                    .AutoIncrement = False
                    .ReadOnly = False
                    .Unique = False
                End With
                myDataTable.Columns.Add(aC_ID)
                aC_ID = New DataColumn
                With aC_ID
                    .DataType = System.Type.GetType("System.Single")
                    .ColumnName = "H мин. (м)"
                    .AutoIncrement = False
                    .ReadOnly = False
                    .Unique = False
                End With
                myDataTable.Columns.Add(aC_ID)
                aC_ID = New DataColumn
                With aC_ID
                    .DataType = System.Type.GetType("System.Single")
                    .ColumnName = "Обем на разкъсване (м3)"
                    .AutoIncrement = False
                    .ReadOnly = False
                    .Unique = False
                End With
                myDataTable.Columns.Add(aC_ID)
                aC_ID = New DataColumn
                With aC_ID
                    .DataType = System.Type.GetType("System.Single")
                    .ColumnName = "Дебит на разкъсване (л/с)"
                    .AutoIncrement = False
                    .ReadOnly = False
                    .Unique = False
                End With
                myDataTable.Columns.Add(aC_ID)
                ' CalcularHo runs between the calls to CU and rcu. The rows below read ho only
                ' after all three calls are done.
                Module1.CU()
                Module1.CalcularHo(Module1.cnudo, Module1.ctramo, ho)
                Module1.rcu()
                ' n = ctramo + 1 stands for the whole route in lista. Each lista entry is a
                ' segment index whose sign sets the direction: a positive entry lists its points
                ' from 1 upward, and a negative entry lists them downward from its last point.
                If n = Module1.ctramo + 1 Then
                    Text = Text + " за последователността от участъци"
                    isgodn = 1
                    For Each itr As Integer In Module1.lista
                        ii = Module1.ijo(Math.Abs(itr))
                        isgodn = isgodn + Module1.puntos(Math.Abs(itr)) - 1
                    Next
                    c1 = 0
                    kk = 0
                    For Each itr As Integer In Module1.lista
                        ' sgodn and j are the two nodes that nudos records for the entry's
                        ' segment. ii is the segment's offset, so its points are ii + 1 to ii +
                        ' puntos.
                        sgodn = Module1.nudos(Math.Abs(itr), 1)
                        j = Module1.nudos(Math.Abs(itr), 2)
                        ii = Module1.ijo(Math.Abs(itr))
                        ' c2 is the distance between points, and tota is the drop in ho per step,
                        ' both spread over puntos - 1 intervals. With longi = 100 and puntos = 5,
                        ' c2 = 25; ho values of 50 and 46 give tota = 1. A segment with fewer than
                        ' two points gets zeros, which avoids dividing by zero.
                        If Module1.puntos(Math.Abs(itr)) > 1 Then
                            c2 = Module1.longi(Math.Abs(itr)) / (Module1.puntos(Math.Abs(itr)) - 1)
                            tota = (ho(sgodn) - ho(j)) / (Module1.puntos(Math.Abs(itr)) - 1)
                        Else
                            c2 = 0
                            tota = 0
                        End If
                        ' Only the first entry of the route lists its first point. Every later one
                        ' skips the point it shares with the entry before.
                        If itr = Module1.lista.First.Value Then
                            isgodn = 1
                        Else
                            isgodn = 2
                        End If
                        If itr > 0 Then
                            For i = isgodn To Module1.puntos(itr)
                                aRow = myDataTable.NewRow()
                                ' kk counts rows across all entries, so "№" runs 1, 2, 3 and so on
                                ' through the whole route instead of restarting for each segment.
                                aRow("№") = kk + 1
                                ' c1 is the running chainage along the whole path. It grows by the
                                ' current segment's c2 before each point but a segment's first, so
                                ' a later segment, which skips the point it shares with the one
                                ' before, places its next point one of its own steps further on.
                                If i > 1 Then c1 = c1 + c2
                                aRow("Метраж") = c1.ToString("N") 'si bilo F
                                aRow("Кота") = Module1.z(ii + i).ToString("N") 'si bilo F
                                ' Ho interpolates ho linearly from node sgodn at point 1 to node j
                                ' at point puntos, then subtracts z at the same point. With the
                                ' numbers above, point 3 gives 50 - 1 * 2 = 48, less z(ii + 3).
                                aRow("Hо (м)") = (ho(sgodn) - tota * (i - 1) - Module1.z(ii + i)).ToString("N") 'si bilo F 
                                ' hmax and hmin are read at the same point and also have z
                                ' subtracted; vmax and qvmax below are shown as stored.
                                aRow("H макс. (м)") = (Module1.hmax(ii + i) - Module1.z(ii + i)).ToString("N") 'si bilo F 
                                aRow("H мин. (м)") = (Module1.hmin(ii + i) - Module1.z(ii + i)).ToString("N") 'si bilo F 
                                aRow("Обем на разкъсване (м3)") = Module1.vmax(ii + i).ToString("N")
                                aRow("Дебит на разкъсване (л/с)") = Module1.qvmax(ii + i).ToString("N")
                                myDataTable.Rows.Add(aRow)
                                kk += 1
                            Next
                        Else
                            ' A negative entry counts down from its last point. For a later entry,
                            ' isgodn = 2 starts the loop at puntos - 1 and skips the last point,
                            ' which is the one it shares with the entry before. With puntos = 5, a
                            ' later entry gives points 4, 3, 2, 1 and the first entry gives 5 to
                            ' 1.
                            For i = Module1.puntos(Math.Abs(itr)) + 1 - isgodn To 1 Step -1
                                aRow = myDataTable.NewRow()
                                aRow("№") = kk + 1
                                ' Chainage grows before every point except the segment's last,
                                ' which is where a reversed walk begins; this mirrors the i > 1
                                ' test of the forward loop.
                                If i < Module1.puntos(Math.Abs(itr)) Then c1 = c1 + c2
                                aRow("Метраж") = c1.ToString("N") 'si bilo F 
                                aRow("Кота") = Module1.z(ii + i).ToString("N") 'si bilo F 
                                ' tota and ho(sgodn) are computed as for a forward walk, so each
                                ' point keeps the Ho of its own position; only the order of the
                                ' rows is reversed.
                                aRow("Hо (м)") = (ho(sgodn) - tota * (i - 1) - Module1.z(ii + i)).ToString("N") 'si bilo F 
                                aRow("H макс. (м)") = (Module1.hmax(ii + i) - Module1.z(ii + i)).ToString("N") 'si bilo F 
                                aRow("H мин. (м)") = (Module1.hmin(ii + i) - Module1.z(ii + i)).ToString("N") 'si bilo F 
                                aRow("Обем на разкъсване (м3)") = Module1.vmax(ii + i).ToString("N")
                                aRow("Дебит на разкъсване (л/с)") = Module1.qvmax(ii + i).ToString("N")
                                myDataTable.Rows.Add(aRow)
                                kk += 1
                            Next
                        End If
                    Next
                Else
                    ' A single segment: its tramo entry is appended to the form's caption.
                    Text = Text + " para tramo " + Module1.tramo(n)
                    isgodn = Module1.puntos(n)
                    c2 = Module1.longi(n) / (Module1.puntos(n) - 1)
                    sgodn = Module1.nudos(n, 1)
                    j = Module1.nudos(n, 2)
                    tota = (ho(sgodn) - ho(j)) / (Module1.puntos(n) - 1)
                    ii = Module1.ijo(n)
                    ' Points run i = 0 to puntos - 1 and are read at ii + i + 1. Chainage is i *
                    ' c2, and Ho falls by tota per step, so i = 0 shows ho(sgodn) and the last
                    ' point shows ho(j), each less z.
                    For i = 0 To Module1.puntos(n) - 1
                        aRow = myDataTable.NewRow()
                        aRow("№") = i + 1
                        aRow("Метраж") = (i * c2).ToString("N") 'si bilo F 
                        aRow("Кота") = Module1.z(ii + i + 1).ToString("N") 'si bilo F 
                        aRow("Hо (м)") = (ho(sgodn) - tota * i - Module1.z(ii + i + 1)).ToString("N") 'ne trqbva da e na i+1 tuk
                        aRow("H макс. (м)") = (Module1.hmax(ii + i + 1) - Module1.z(ii + i + 1)).ToString("N") 'si bilo F
                        aRow("H мин. (м)") = (Module1.hmin(ii + i + 1) - Module1.z(ii + i + 1)).ToString("N")
                        aRow("Обем на разкъсване (м3)") = Module1.vmax(ii + i + 1).ToString("N")
                        aRow("Дебит на разкъсване (л/с)") = Module1.qvmax(ii + i + 1).ToString("N")
                        myDataTable.Rows.Add(aRow)
                    Next
                End If
                ' Each branch builds its own style after its rows; only the branch that ran adds a
                ' style to DataGrid1.
                Dim myTableStyle As New DataGridTableStyle
                With myTableStyle
                    .MappingName = "TablaValores"
                    .GridColumnStyles.Add(mystylenumero)
                End With
                Dim mystylemetraj As New DataGridTextBoxColumn
                With mystylemetraj
                    .MappingName = "Метраж"
                    .HeaderText = "Метраж"
                    .Width = gr.MeasureString("_Метраж_", Font).Width
                    .Alignment = HorizontalAlignment.Center
                End With
                myTableStyle.GridColumnStyles.Add(mystylemetraj)
                Dim mystylekota As New DataGridTextBoxColumn
                With mystylekota
                    .MappingName = "Кота"
                    .HeaderText = "Кота"
                    .Width = gr.MeasureString("_Кота_", Font).Width
                    .Alignment = HorizontalAlignment.Center
                End With
                myTableStyle.GridColumnStyles.Add(mystylekota)
                Dim mystyleho As New DataGridTextBoxColumn
                With mystyleho
                    .MappingName = "Hо (м)"
                    .HeaderText = "Hо (м)"
                    .Width = gr.MeasureString("_Hо (м)_", Font).Width
                    .Alignment = HorizontalAlignment.Center
                End With
                myTableStyle.GridColumnStyles.Add(mystyleho)
                Dim mystylehmax As New DataGridTextBoxColumn
                With mystylehmax
                    .MappingName = "H макс. (м)"
                    .HeaderText = "H макс. (м)"
                    .Width = gr.MeasureString("_H макс. (м)_", Font).Width
                    .Alignment = HorizontalAlignment.Center
                End With
                myTableStyle.GridColumnStyles.Add(mystylehmax)
                Dim mystylehmin As New DataGridTextBoxColumn
                With mystylehmin
                    .MappingName = "H мин. (м)"
                    .HeaderText = "H мин. (м)"
                    .Width = gr.MeasureString("_H мин. (м)_", Font).Width
                    .Alignment = HorizontalAlignment.Center
                End With
                myTableStyle.GridColumnStyles.Add(mystylehmin)
                Dim mystylevmax As New DataGridTextBoxColumn
                With mystylevmax
                    .MappingName = "Обем на разкъсване (м3)"
                    .HeaderText = "Обем на разкъсване (м3)"
                    .Width = gr.MeasureString("_Обем на разкъсване (м3)_", Font).Width
                    .Alignment = HorizontalAlignment.Center
                End With
                myTableStyle.GridColumnStyles.Add(mystylevmax)
                Dim mystyleqvmax As New DataGridTextBoxColumn
                With mystyleqvmax
                    .MappingName = "Дебит на разкъсване (л/с)"
                    .HeaderText = "Дебит на разкъсване (л/с)"
                    .Width = gr.MeasureString("_Дебит на разкъсване (л/с)_", Font).Width
                    .Alignment = HorizontalAlignment.Center
                End With
                myTableStyle.GridColumnStyles.Add(mystyleqvmax)
                DataGrid1.TableStyles.Add(myTableStyle)
                DataGrid1.DataSource = myDataTable
            ' Same layout as case 2, with an added "H момент. (м)" column from h less z. Here
            ' CalcularHo is called without CU and rcu around it.
            Case 3, 5
                aC_ID = New DataColumn
                With aC_ID
                    .DataType = System.Type.GetType("System.Single")
                    .ColumnName = "Метраж"
                    .AutoIncrement = False
                    .ReadOnly = False
                    .Unique = False
                End With
                myDataTable.Columns.Add(aC_ID)
                aC_ID = New DataColumn
                With aC_ID
                    .DataType = System.Type.GetType("System.Single")
                    .ColumnName = "Кота"
                    .AutoIncrement = False
                    .ReadOnly = False
                    .Unique = False
                End With
                myDataTable.Columns.Add(aC_ID)
                aC_ID = New DataColumn
                With aC_ID
                    .DataType = System.Type.GetType("System.Single")
                    .ColumnName = "Hо (м)"
                    .AutoIncrement = False
                    .ReadOnly = False
                    .Unique = False
                End With
                myDataTable.Columns.Add(aC_ID)
                aC_ID = New DataColumn
                With aC_ID
                    .DataType = System.Type.GetType("System.Single")
                    .ColumnName = "H момент. (м)"
                    .AutoIncrement = False
                    .ReadOnly = False
                    .Unique = False
                End With
                myDataTable.Columns.Add(aC_ID)
                aC_ID = New DataColumn
                With aC_ID
                    .DataType = System.Type.GetType("System.Single")
                    .ColumnName = "H макс. (м)"
                    .AutoIncrement = False
                    .ReadOnly = False
                    .Unique = False
                End With
                myDataTable.Columns.Add(aC_ID)
                aC_ID = New DataColumn
                With aC_ID
                    .DataType = System.Type.GetType("System.Single")
                    .ColumnName = "H мин. (м)"
                    .AutoIncrement = False
                    .ReadOnly = False
                    .Unique = False
                End With
                myDataTable.Columns.Add(aC_ID)
                aC_ID = New DataColumn
                With aC_ID
                    .DataType = System.Type.GetType("System.Single")
                    .ColumnName = "Обем на разкъсване (м3)"
                    .AutoIncrement = False
                    .ReadOnly = False
                    .Unique = False
                End With
                myDataTable.Columns.Add(aC_ID)
                aC_ID = New DataColumn
                With aC_ID
                    .DataType = System.Type.GetType("System.Single")
                    .ColumnName = "Дебит на разкъсване (л/с)"
                    .AutoIncrement = False
                    .ReadOnly = False
                    .Unique = False
                End With
                myDataTable.Columns.Add(aC_ID)
                ' ho is passed to CalcularHo before any row below reads it.
                Module1.CalcularHo(Module1.cnudo, Module1.ctramo, ho)
                If n = Module1.ctramo + 1 Then
                    Text = Text + " за последователността от участъци"
                    isgodn = 1
                    For Each itr As Integer In Module1.lista
                        ii = Module1.ijo(Math.Abs(itr))
                        isgodn = isgodn + Module1.puntos(Math.Abs(itr)) - 1
                    Next
                    c1 = 0
                    kk = 0
                    For Each itr As Integer In Module1.lista
                        ' As in case 2, only the first entry of the route keeps its point 1.
                        If itr = Module1.lista.First.Value Then
                            isgodn = 1
                        Else
                            isgodn = 2
                        End If
                        If itr > 0 Then
                            ' Positive entries use itr directly as the index; the negative branch
                            ' uses -itr, which equals Math.Abs(itr) there.
                            sgodn = Module1.nudos(itr, 1)
                            j = Module1.nudos(itr, 2)
                            ii = Module1.ijo(itr)
                            If Module1.puntos(itr) > 1 Then
                                c2 = Module1.longi(itr) / (Module1.puntos(itr) - 1)
                                tota = (ho(sgodn) - ho(j)) / (Module1.puntos(itr) - 1)
                            Else
                                c2 = 0
                                tota = 0
                            End If
                            For i = isgodn To Module1.puntos(itr)
                                aRow = myDataTable.NewRow()
                                aRow("№") = kk + 1
                                If i > 1 Then c1 = c1 + c2
                                aRow("Метраж") = c1.ToString("N") 'si bilo F 
                                aRow("Кота") = Module1.z(ii + i).ToString("N") 'si bilo F 
                                aRow("Hо (м)") = (ho(sgodn) - tota * (i - 1) - Module1.z(ii + i)).ToString("N") 'si bilo F 
                                ' Read at the same point as the other columns and, like them,
                                ' shown with z subtracted.
                                aRow("H момент. (м)") = (Module1.h(ii + i) - Module1.z(ii + i)).ToString("N") 'si bilo F 
                                aRow("H макс. (м)") = (Module1.hmax(ii + i) - Module1.z(ii + i)).ToString("N") 'si bilo F 
                                aRow("H мин. (м)") = (Module1.hmin(ii + i) - Module1.z(ii + i)).ToString("N") 'si bilo F 
                                aRow("Обем на разкъсване (м3)") = Module1.vmax(ii + i).ToString("N")
                                aRow("Дебит на разкъсване (л/с)") = Module1.qvmax(ii + i).ToString("N")
                                myDataTable.Rows.Add(aRow)
                                kk += 1
                            Next
                        Else
                            sgodn = Module1.nudos(-itr, 1)
                            j = Module1.nudos(-itr, 2)
                            ii = Module1.ijo(-itr)
                            If Module1.puntos(-itr) > 1 Then
                                c2 = Module1.longi(-itr) / (Module1.puntos(-itr) - 1)
                                ' Both the difference in tota and the sign in the Ho formula are
                                ' flipped compared with case 2. Ho is still ho(sgodn) + (ho(j) -
                                ' ho(sgodn)) * (i - 1) / (puntos - 1), the same line: point 1
                                ' shows ho(sgodn) and point puntos shows ho(j).
                                tota = (ho(j) - ho(sgodn)) / (Module1.puntos(-itr) - 1) 'si bilo - nm zashtp
                            Else
                                c2 = 0
                                tota = 0
                            End If
                            For i = Module1.puntos(-itr) + 1 - isgodn To 1 Step -1
                                aRow = myDataTable.NewRow()
                                aRow("№") = kk + 1
                                ' As in case 2, chainage does not grow at the segment's last
                                ' point, where the reversed walk begins.
                                If i < Module1.puntos(-itr) Then c1 = c1 + c2
                                aRow("Метраж") = c1.ToString("N") 'si bilo F 
                                aRow("Кота") = Module1.z(ii + i).ToString("N") 'si bilo F 
                                aRow("Hо (м)") = (ho(sgodn) + tota * (i - 1) - Module1.z(ii + i)).ToString("N") 'si bilo F 
                                aRow("H момент. (м)") = (Module1.h(ii + i) - Module1.z(ii + i)).ToString("N") 'si bilo F 
                                aRow("H макс. (м)") = (Module1.hmax(ii + i) - Module1.z(ii + i)).ToString("N") 'si bilo F 
                                aRow("H мин. (м)") = (Module1.hmin(ii + i) - Module1.z(ii + i)).ToString("N") 'si bilo F 
                                aRow("Обем на разкъсване (м3)") = Module1.vmax(ii + i).ToString("N")
                                aRow("Дебит на разкъсване (л/с)") = Module1.qvmax(ii + i).ToString("N")
                                myDataTable.Rows.Add(aRow)
                                kk += 1
                            Next
                        End If
                    Next itr
                Else
                    Text = Text + " para tramo " + Module1.tramo(n)
                    isgodn = Module1.puntos(n)
                    c2 = Module1.longi(n) / (Module1.puntos(n) - 1)
                    sgodn = Module1.nudos(n, 1)
                    j = Module1.nudos(n, 2)
                    tota = (ho(sgodn) - ho(j)) / (Module1.puntos(n) - 1)
                    ii = Module1.ijo(n)
                    ' Same single-segment walk as in case 2, with one more column read at ii + i +
                    ' 1.
                    For i = 0 To Module1.puntos(n) - 1
                        aRow = myDataTable.NewRow()
                        aRow("№") = i + 1
                        aRow("Метраж") = (i * c2).ToString("N") 'si bilo F
                        aRow("Кота") = Module1.z(ii + i + 1).ToString("N") 'si bilo F 
                        aRow("Hо (м)") = (ho(sgodn) - tota * i - Module1.z(ii + i + 1)).ToString("N") 'si bilo F 
                        aRow("H момент. (м)") = (Module1.h(ii + i + 1) - Module1.z(ii + i + 1)).ToString("N") 'si bilo F 
                        aRow("H макс. (м)") = (Module1.hmax(ii + i + 1) - Module1.z(ii + i + 1)).ToString("N") 'si bilo F 
                        aRow("H мин. (м)") = (Module1.hmin(ii + i + 1) - Module1.z(ii + i + 1)).ToString("N") 'si bilo F 
                        aRow("Обем на разкъсване (м3)") = Module1.vmax(ii + i + 1).ToString("N")
                        aRow("Дебит на разкъсване (л/с)") = Module1.qvmax(ii + i + 1).ToString("N")
                        myDataTable.Rows.Add(aRow)
                    Next
                End If
                Dim myTableStyle As New DataGridTableStyle
                With myTableStyle
                    .MappingName = "TablaValores"
                    .GridColumnStyles.Add(mystylenumero)
                End With
                Dim mystylemetraj As New DataGridTextBoxColumn
                With mystylemetraj
                    .MappingName = "Метраж"
                    .HeaderText = "Метраж"
                    .Width = gr.MeasureString("_Метраж_", Font).Width
                    .Alignment = HorizontalAlignment.Center
                End With
                myTableStyle.GridColumnStyles.Add(mystylemetraj)
                Dim mystylekota As New DataGridTextBoxColumn
                With mystylekota
                    .MappingName = "Кота"
                    .HeaderText = "Кота"
                    ' The "Кота" and "Hо (м)" widths are measured from eight digits rather than
                    ' from their headers. The "Hо (м)" header text carries two trailing spaces.
                    .Width = gr.MeasureString("12345678", Font).Width
                    .Alignment = HorizontalAlignment.Center
                End With
                myTableStyle.GridColumnStyles.Add(mystylekota)
                Dim mystyleho As New DataGridTextBoxColumn
                With mystyleho
                    .MappingName = "Hо (м)"
                    .HeaderText = "Hо (м)  "
                    .Width = gr.MeasureString("12345678", Font).Width
                    .Alignment = HorizontalAlignment.Center
                End With
                myTableStyle.GridColumnStyles.Add(mystyleho)
                Dim mystyleh As New DataGridTextBoxColumn
                With mystyleh
                    .MappingName = "H момент. (м)"
                    .HeaderText = "H момент. (м)"
                    .Width = gr.MeasureString("_H момент. (м)_", Font).Width
                    .Alignment = HorizontalAlignment.Center
                End With
                myTableStyle.GridColumnStyles.Add(mystyleh)
                Dim mystylehmax As New DataGridTextBoxColumn
                With mystylehmax
                    .MappingName = "H макс. (м)"
                    .HeaderText = "H макс. (м)"
                    .Width = gr.MeasureString("_H макс. (м)_", Font).Width
                    .Alignment = HorizontalAlignment.Center
                End With
                myTableStyle.GridColumnStyles.Add(mystylehmax)
                Dim mystylehmin As New DataGridTextBoxColumn
                With mystylehmin
                    .MappingName = "H мин. (м)"
                    .HeaderText = "H мин. (м)"
                    .Width = gr.MeasureString("_H мин. (м)_", Font).Width
                    .Alignment = HorizontalAlignment.Center
                End With
                myTableStyle.GridColumnStyles.Add(mystylehmin)
                Dim mystylevmax As New DataGridTextBoxColumn
                With mystylevmax
                    .MappingName = "Обем на разкъсване (м3)"
                    .HeaderText = "Обем на разкъсване (м3)"
                    .Width = gr.MeasureString("_Обем на разкъсване (м3)_", Font).Width
                    .Alignment = HorizontalAlignment.Center
                End With
                myTableStyle.GridColumnStyles.Add(mystylevmax)
                Dim mystyleqvmax As New DataGridTextBoxColumn
                With mystyleqvmax
                    .MappingName = "Дебит на разкъсване (л/с)"
                    .HeaderText = "Дебит на разкъсване (л/с)"
                    .Width = gr.MeasureString("_Дебит на разкъсване (л/с)_", Font).Width
                    .Alignment = HorizontalAlignment.Center
                End With
                myTableStyle.GridColumnStyles.Add(mystyleqvmax)
                DataGrid1.TableStyles.Add(myTableStyle)
                DataGrid1.DataSource = myDataTable
        End Select
        ' Released once the table is bound. The early return for errores happens before the
        ' Graphics is created.
        gr.Dispose()
    End Sub

    ''' <summary>
    ''' Copies the table as tab-separated text: a heading, a blank line, one line of column names,
    ''' then one line per row. Every name and cell is followed by a tab, so each line ends with a
    ''' tab before its CRLF.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim j, k, nod1, nod2 As Integer
        Dim headingThree As String
        Dim s As New System.Text.StringBuilder
        ' The heading is chosen from caso and tramoF3 in Module1, not from the branch that built
        ' the table. Both must describe the same data for the heading to match.
        Select Case caso
            Case 1, 4
                ' The heading names the node nudo(nimpi(nodoF4)), trimmed.
                headingThree = "Развитие на налягане и дебит във възел " + Trim(nudo(nimpi(nodoF4)))
            Case Else
                ' tramoF3 above ctramo means the route. Its ends come from the first and last
                ' entries of lista, with the sign choosing the column of nudos. lista = {3, -5}
                ' gives nod1 = nudos(3, 1) and nod2 = nudos(5, 1), because a reversed segment
                ' starts at its second node and ends at its first.
                If tramoF3 > ctramo Then
                    If lista(0) > 0 Then
                        nod1 = nudos(lista(0), 1)
                    Else
                        nod1 = nudos(Math.Abs(lista(0)), 2)
                    End If
                    If lista(lista.Count - 1) > 0 Then
                        nod2 = nudos(Math.Abs(lista(lista.Count - 1)), 2)
                    Else
                        nod2 = nudos(Math.Abs(lista(lista.Count - 1)), 1)
                    End If
                    headingThree = "Обвивни линии по траектория между възли " + Trim(nudo(nod1)) + " и " + Trim(nudo(nod2))
                Else
                    ' A single segment: the heading names tramoF3, the one shown, and its two end
                    ' nodes.
                    headingThree = "Обвивни линии в участък " + Trim(tramo(tramoF3)) + " (между възли " + Trim(nudo(nudos(tramoF3, 1))) + " и " + Trim(nudo(nudos(tramoF3, 2))) + ")"
                End If
        End Select
        s.Append((headingThree + vbCrLf) & vbCrLf)
        ' Column names come from myDataTable in the order the columns were added, so the header
        ' line matches the cell order of each row below.
        For j = 0 To myDataTable.Columns.Count - 1
            If Not IsDBNull(myDataTable.Columns(j).ColumnName) Then _
                s.Append(myDataTable.Columns(j).ColumnName)
            s.Append(vbTab)
        Next
        s.Append(vbCrLf)
        For j = 0 To myDataTable.Rows.Count - 1
            For k = 0 To myDataTable.Columns.Count - 1
                ' Each cell is turned into text by &, so the copy shows the Single stored in the
                ' cell, not the "N" string it was set from.
                s.Append(myDataTable.Rows(j)(k) & vbTab)
            Next
            s.Append(vbCrLf)
        Next
        ' Passing True keeps the text on the clipboard after the application exits.
        Clipboard.SetDataObject(s.ToString(), True)
        ShowMsg("Таблицата се откопира в Клипборда." + vbCrLf + "Можете да я въведете в някой документ.", ShowMsgImage.Info, "Копиране")
    End Sub
End Class
