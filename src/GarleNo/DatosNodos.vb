''' <summary>
''' Edits node data in a form built from three grids. A bound grid lists each node's number, name,
''' type, description and elevation from the shared arrays nudo, tnudo, descn and zn; a second grid
''' shows the selected node's type-specific parameters read from ee; a third shows its pump curve
''' points. Moving the current cell in the node grid drives everything: CurrentCellChanged first
''' checks whether the type of the node just left was edited, then clears both other grids and has
''' PorTipoDeNodo refill them for the new node. Edits set the shared HuboCambios and clear
''' SimulacionYa, and Button2 checks HuboCambios when the form closes.
''' </summary>
Public Class DatosNodos

    ''' <summary>
    ''' Node table bound to DataGridView1, with one row per node from 1 to cnudo.
    ''' </summary>
    Dim myDataTable As New DataTable("TablaNodos")
    ''' <summary>
    ''' Pump curve points for the selected node, with one row per point. It is cleared and refilled
    ''' each time the selected node changes.
    ''' </summary>
    Dim myDataTable2 As New DataTable("CurvaDeBomba")
    ''' <summary>
    ''' State of the node-grid cell that was current before the latest move: iprevio is the 1-based
    ''' node row, jprevio the 0-based column, and tnudoprevio the type stored in tnudo for that node
    ''' when it was entered.
    ''' </summary>
    Dim iprevio As Integer, jprevio As Integer, tnudoprevio As Integer

    ''' <summary>
    ''' Number of parameter rows shown for each node type, indexed by type 0 to 40. Only entries 0,
    ''' 7 and 13 to 24 are written here, so every other entry keeps its default of zero.
    ''' </summary>
    Dim cden(0 To 40) As Short
    ''' <summary>
    ''' Offset added to the node's base index ijoe(i) to reach parameter j of a type inside ee,
    ''' indexed as nfe(type, j).
    ''' </summary>
    Dim nfe(0 To 40, 0 To 16) As Int16

    ''' <summary>
    ''' Closes the form. If HuboCambios is set, it first shows a critical notice that changes to
    ''' node data are not accepted and sets formula to "M".
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        If HuboCambios Then
            ShowMsg("Тази безплатна демонстративна версия на НУАСГ не включва промяна на входните данни за възлите." + vbCrLf + "Направените промени в данните за възлите не се приемат" + vbCrLf + "(може обаче да се правят промени в данните за участъците)." + vbCrLf + vbCrLf + "За придобиване на пълната платена версия можете да се обърнете към:" + vbCrLf + vbCrLf + "проф. д-р. инж. Иван Д. Петров, i.petrov@mail.example" + vbCrLf + "или" + vbCrLf + "доц. д-р. инж. Георги С. Николов, g.nikolov@mail.example" + vbCrLf + vbCrLf + "Технически институт, Примерград", "", ShowMsgImage.Critical, "Информация")
            formula = "M"
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds both table schemas, fills the node table from the shared arrays, and sets up the
    ''' two-column parameter grid. It then shows node 1's parameters before binding the node grid.
    ''' </summary>
    Private Sub DatosNodos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Int16
        Dim column As Data.DataColumn
        column = New Data.DataColumn
        column.DataType = System.Type.GetType _
                ("System.Int32")
        column.ColumnName = "№"
        column.AutoIncrement = True
        column.ReadOnly = True
        column.Unique = True
        myDataTable.Columns.Add(column)

        ' Добавя нова колона към таблицата.
        column = New Data.DataColumn
        column.DataType = System.Type.GetType _
            ("System.String")
        column.ColumnName = "Възел"
        column.AutoIncrement = False
        column.ReadOnly = False
        column.Unique = False

        myDataTable.Columns.Add(column)

        column = New Data.DataColumn
        column.DataType = System.Type.GetType _
            ("System.Int16")
        column.ColumnName = "Тип"
        column.AutoIncrement = False
        column.ReadOnly = False
        column.Unique = False

        myDataTable.Columns.Add(column)

        ' Добавя колона за описанието към таблицата.
        column = New Data.DataColumn
        column.DataType = System.Type.GetType _
          ("System.String")
        column.ColumnName = "Описание"
        column.AutoIncrement = False
        column.ReadOnly = False
        column.Unique = False

        myDataTable.Columns.Add(column)

        ' Добавя колона за котата към таблицата.
        column = New Data.DataColumn
        column.DataType = System.Type.GetType _
      ("System.Single")
        column.ColumnName = "Кота (м)"
        column.AutoIncrement = False
        column.ReadOnly = False
        column.Unique = False

        myDataTable.Columns.Add(column)
        ' Създава ред
        '
        Dim row As Data.DataRow

        ' Попълва таблицата с номера, възел, код, описание, кота. 
        For i = 1 To cnudo
            row = myDataTable.NewRow()
            row("№") = i
            row("Възел") = nudo(i)
            row("Тип") = tnudo(i)
            row("Описание") = descn(tnudo(i))
            row("Кота (м)") = zn(i)
            myDataTable.Rows.Add(row)
        Next

        ' Добавя първата колона към таблицата.
        column = New Data.DataColumn
        column.DataType = System.Type.GetType _
          ("System.Single")
        column.ColumnName = "Дебит (л/с)"
        column.Unique = False

        ' Добавя първата колона към таблицата.
        myDataTable2.Columns.Add(column)

        ' Добавя втората колона към таблицата.
        column = New Data.DataColumn
        column.DataType = System.Type.GetType _
          ("System.Single")
        column.ColumnName = "Напор (м)"
        column.Unique = False

        ' Добавя втората колона към таблицата. Тя се наименува "Напор (м)"
        myDataTable2.Columns.Add(column)

        column = New Data.DataColumn
        column.DataType = System.Type.GetType _
          ("System.Single")
        column.ColumnName = "КПД (%)"
        column.Unique = False

        ' Добавя третата колона към таблицата. Тя се наименува "КПД (%)"
        myDataTable2.Columns.Add(column)

        ' The parameter grid is unbound and has just a label column and a value column. The label
        ' column is read-only, and neither column can be sorted, so row order stays the order
        ' PorTipoDeNodo adds the rows in.
        DataGridView2.ColumnCount = 2
        DataGridView2.Columns(0).Name = "Данна"
        DataGridView2.Columns(1).Name = "Стойност"
        DataGridView2.Columns("Данна").ReadOnly = True
        DataGridView2.AutoResizeColumns()
        DataGridView2.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        DataGridView2.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
        DataGridView2.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView2.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        DataGridView2.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView2.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView2.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

        nodo = 1 ' Тук за първи път к-та на първия възел =1. При следваща обработка ще бъде зададен като  = j 
        PorTipoDeNodo(1)

        ' Определя колекцията данни
        DataGridView1.DataSource = myDataTable
        ' The description is derived from the type and is rewritten only by CurrentCellChanged, so
        ' the user cannot edit it.
        DataGridView1.Columns("Описание").ReadOnly = True
        DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        ' Records row 1, column 0 as the starting cell. Because jprevio is not 2, the first cell
        ' move does no type check.
        iprevio = 1
        jprevio = 0
        tnudoprevio = tnudo(1)
        ' Reset last so the form opens with no recorded change, whatever the setup above did.
        HuboCambios = False
        Me.AutoSize = True
    End Sub

    ''' <summary>
    ''' Closes the form without checking HuboCambios.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'Връщане в главната форма
        Me.Close()

    End Sub

    ''' <summary>
    ''' Runs on every move of the current cell in the node grid. It first handles the cell being
    ''' left, then loads the grids for the row being entered.
    ''' </summary>
    Private Sub DataGridView1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.CurrentCellChanged
        Dim csource As Int16, ctarget As Int16

        ' Проверява дали е сменен типът на възела. Ако типът се промени, се обновява описанието.


        ' i=  реда, в която е била клетката в Datagrid 1 до промяната, от която се премества, а  j= колона ( вследствие селекция ново i и j се определят кая е новата клетка, от която се премества).
        ' иницирано е от действията на потребителя ( не е init в програма)
        Dim i As Int16 = DataGridView1.CurrentCellAddress.Y + 1
        Dim j As Int16 = DataGridView1.CurrentCellAddress.X
        ' Column 2 is "Тип". The check runs only when the cell just left was a type cell holding a
        ' value.
        If ((jprevio = 2) AndAlso Not IsDBNull(DataGridView1.Rows(iprevio - 1).Cells(2).Value())) Then
            ' For types 28 to 31, 33, 36 to 47 and above 48, both csource and ctarget stay at
            ' their local default of 0. The test below then finds no change, and the description
            ' is left as it was.
            If CInt(DataGridView1.Rows(iprevio - 1).Cells(2).Value()) >= 28 AndAlso CInt(DataGridView1.Rows(iprevio - 1).Cells(2).Value()) <= 31 OrElse
                CInt(DataGridView1.Rows(iprevio - 1).Cells(2).Value()) = 33 OrElse
                CInt(DataGridView1.Rows(iprevio - 1).Cells(2).Value()) >= 36 AndAlso CInt(DataGridView1.Rows(iprevio - 1).Cells(2).Value()) <= 47 OrElse
                CInt(DataGridView1.Rows(iprevio - 1).Cells(2).Value()) > 48 Then
            Else
                csource = DataGridView1.Rows(iprevio - 1).Cells(2).Value()
                ' The grid value is compared with the type in tnudo as recorded when the cell was
                ' entered. For example, changing row 3 from 13 to 14 gives csource 14 and ctarget
                ' 13, so the description becomes descn(14).
                ctarget = tnudoprevio
            End If

            If csource <> ctarget Then
                ' The description column is locked for the user, so it is unlocked only for this
                ' one write.
                DataGridView1.Rows(iprevio - 1).Cells("Описание").ReadOnly = False
                DataGridView1.Rows(iprevio - 1).Cells("Описание").Value = descn(csource)
                DataGridView1.Rows(iprevio - 1).Cells("Описание").ReadOnly = True
                HuboCambios = True
                SimulacionYa = False
            End If
        End If

        ' PorTipoDeNodo only appends rows, so both the parameter grid and the curve table must be
        ' emptied first. Otherwise the previous node's rows would remain above the new ones.
        DataGridView2.Rows.Clear()
        myDataTable2.Clear()
        ' clear previous data upon selection of new cell (node)
        nodo = i
        PorTipoDeNodo(i)
        iprevio = i
        jprevio = j
        ' Captures the stored type of the node now entered. A later move out of its type cell
        ' compares against this value.
        tnudoprevio = tnudo(i)
        HuboCambios = True
    End Sub

    ''' <summary>
    ''' Returns the label for parameter row j of a node of type i, or an empty string when the type
    ''' or row has no label. Types 1 to 6 always give an empty string, and types 7 and 34 give the
    ''' same label for every j.
    ''' </summary>
    Public Function Texto(ByVal i As Int16, ByVal j As Int16) As String
        Texto = ""
        Select Case i

            Case 1
                Return Texto
            Case 2
                Return Texto
            Case 3
                Return Texto
            Case 4
                Return Texto
            Case 5, 6
                Return Texto
            Case 7

                Texto = "Кота водно ниво (м)"
            Case 8, 9, 11, 12
                Select Case j
                    Case 1
                        Texto = "Номинален дебит (л/с)"
                    Case 2
                        Texto = "Номинален напор (м)"
                End Select

            Case 13 To 24
                Select Case j
                    Case 1
                        Texto = "Брой помпи"
                    Case 2
                        Texto = "Местни загуби на напор (м)"
                    Case 3
                        Texto = "Q с което са изчислени (л/с)"
                    Case 4
                        Texto = "Кота водно ниво (м)"
                End Select
            Case 25, 26
                Select Case j
                    Case 1
                        Texto = "Брой турбини"
                    Case 2
                        Texto = "Местни загуби на напор ВЕЦ (м)"
                    Case 3
                        Texto = "Q с което са изчислени (л/с)"
                    Case 4
                        Texto = "Кота водно ниво (м)"
                    Case 5
                        Texto = "Номинален напор една турбина (м)"
                    Case 6
                        Texto = "Номинални обороти/мин"
                End Select
            Case 32 ' Спираща вътрешна помпа
                Select Case j
                    Case 1
                        Texto = "Брой помпи"
                    Case 2
                        Texto = "Местни загуби на напор (м)"
                    Case 3
                        Texto = "Q с което са изчислени (л/с)"
                End Select
            Case 34
                Texto = "Дебит (л/с)"
            Case 35
                Select Case j
                    Case 1
                        Texto = "Максимален дебит (л/с)"
                    Case 2
                        Texto = "Номинален напор (м)"
                End Select
            Case 36
                Select Case j
                    Case 1
                        Texto = "Местни загуби на напор (м)"
                    Case 2
                        Texto = "Дебит (л/с)"
                    Case 3
                        Texto = "Кота водно ниво (м)"
                    Case 4
                        Texto = "Пореден номер на контрлния възел"
                    Case 5
                        Texto = "Изискуемо налягане в контрлния възел (м)"
                End Select
            Case 37
                Select Case j
                    Case 1
                        Texto = "Местни загуби на напор (м)"
                    Case 2
                        Texto = "Q с което са изчислени (л/с)"
                    Case 3
                        Texto = "Кота водно ниво (м)"
                    Case 4
                        Texto = "Пореден номер на контрлния възел"
                    Case 5
                        Texto = "Изискуемо налягане в контрлния възел (м)"
                End Select
        End Select
    End Function

    ''' <summary>
    ''' Commits each edit as soon as the cell becomes dirty, so the value reaches the cell at once
    ''' instead of when the cell is left. The flag is set whenever the dirty state changes.
    ''' </summary>
    Private Sub DataGridView2_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView2.CurrentCellDirtyStateChanged
        If DataGridView2.IsCurrentCellDirty Then
            DataGridView2.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
        HuboCambios = True
    End Sub

    ''' <summary>
    ''' Clears SimulacionYa whenever focus leaves the parameter grid, whether or not anything was
    ''' edited.
    ''' </summary>
    Private Sub DataGridView2_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView2.Leave
        SimulacionYa = False
    End Sub

    Private Sub DataGridView3_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView3.CurrentCellChanged
        ' Counts rows in myDataTable2, meaning the points loaded for the node, not rows typed into
        ' the unbound grid.
        If myDataTable2.Rows.Count > 10 Then
            ShowMsg("Не може да се дадат над 10 точки за помпената характеристика.", "", ShowMsgImage.Alert, "Грешка")
        End If
        HuboCambios = True
    End Sub

    Private Sub DataGridView3_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView3.Leave
        HuboCambios = True
    End Sub

    ''' <summary>
    ''' Fills the parameter grid and the curve grid for node i. The curve grid is disabled while it
    ''' is rebuilt. The cden and nfe tables are rewritten on every call, before they are read.
    ''' </summary>
    Public Sub PorTipoDeNodo(ByVal i)
        cden(0) = 0
        Dim j As Int16
        cden(7) = 1 'j=T1 de lohdat.for
        nfe(7, 1) = 1

        For j = 13 To 24 'j=generatrice de MCCN-29f.Par  
            ' Pump types show four rows, read from ee at offsets 1, 35, 36 and 37 from the node's
            ' base. For type 13, the rows are ee(j8+1), ee(j8+35), ee(j8+36) and ee(j8+37),
            ' labelled by Texto(13, 1) to Texto(13, 4).
            cden(j) = 4
            nfe(j, 1) = 1
            nfe(j, 2) = 35
            nfe(j, 3) = 36
            nfe(j, 4) = 37

        Next j

        DataGridView3.Enabled = False
        Dim kl As DataGridViewComboBoxCell
        Dim j8 As Integer
        ' j8 is this node's base index into ee, and every value read below is addressed relative
        ' to it.
        j8 = ijoe(i)
        kl = New DataGridViewComboBoxCell
        kl.Items.AddRange(tvalvula)
        Select Case tnudo(i)
            ' These types have no parameter rows.
            Case 0, 1, 2, 3, 4, 5, 6, 10, 28 To 31, 33

            Case Else

                For j = 1 To cden(tnudo(i))
                    ' Str formats the number using the invariant decimal point, and adds a leading
                    ' space for values that are not negative.
                    DataGridView2.Rows.Add(Texto(tnudo(i), j), Str(ee(j8 + nfe(tnudo(i), j))))
                Next j
        End Select


        Select Case tnudo(i)

            ' Only these types have a pump curve.
            Case 13 To 24, 32, 48

                DataGridView3.Rows.Clear()
                DataGridView3.Columns.Clear()
                ' Determina colectia datelor datagridview3
                DataGridView3.AllowUserToAddRows = True
                Dim jon As Short
                ' ee(j8+4) holds the point count, and a value of 2 or less is treated as no stored
                ' curve. The flow, head and efficiency values sit in blocks ten slots apart. With
                ' 3 points, flow is read from ee(j8+5) to ee(j8+7), head from ee(j8+15) to
                ' ee(j8+17), and efficiency from ee(j8+25) to ee(j8+27).
                If ee(j8 + 4) > 2 Then
                    For jon = 1 To CInt(ee(j8 + 4))
                        ' CREATE A NEW ROW
                        Dim theRow As DataRow = myDataTable2.NewRow()
                        theRow("Дебит (л/с)") = ee(j8 + 4 + jon)
                        theRow("Напор (м)") = ee(j8 + 14 + jon)
                        theRow("КПД (%)") = ee(j8 + 24 + jon)
                        ' INSERT THE NEW ROW INTO THE DataTable
                        myDataTable2.Rows.Add(theRow)
                    Next jon
                Else
                    ' With no stored curve, three empty rows are offered for entry.
                    For jon = 1 To 3
                        ' CREATE A NEW ROW
                        Dim theRow As DataRow = myDataTable2.NewRow()
                        ' INSERT THE NEW ROW INTO THE DataTable
                        myDataTable2.Rows.Add(theRow)
                    Next jon
                End If
                ' The curve grid is unbound: filled here from myDataTable2.
                LlenarSinEnlace(DataGridView3, myDataTable2)

                If DataGridView3.RowCount > 10 Then DataGridView3.AllowUserToAddRows = False
            Case Else
                ' Types without a curve leave the curve grid empty, with no rows and no columns.
                DataGridView3.Rows.Clear()
                DataGridView3.Columns.Clear()
                DataGridView1.Refresh()
        End Select
        DataGridView3.Enabled = True
        DataGridView3.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

    End Sub

    ''' <summary>
    ''' Shows the list of node type codes and their meanings in an information box.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ShowMsg(
     "Тип 0   ВЪЗЕЛ БЕЗ СЪОРЪЖЕНИЕ. Представя обща точка на два или повече тръбни участъка, или краен възел." + vbCrLf +
     "Тип 1   ВИНДКЕСЕЛ" + vbCrLf +
     "Тип 2   ВОДНА КУЛА" + vbCrLf +
     "Тип 3   ОТКРИТ РЕЗЕРВОАР ЗА ВПУСКАНЕ НА ВОДА. Предотвратява разкъсване на водната струя. Снабден с обратна клапа, има свободното водно ниво по-ниско от онова отговарящо на напора." + vbCrLf +
     "Тип 4   ЗАТВОРЕН РЕЗЕРВОАР ЗА ВПУСКАНЕ НА ВОДА. Затворен обем снабден с въздушници. Предотвратява разкъсване на водната струя." + vbCrLf +
     "Тип 5   ВЪЗДУШНИК ЗА ВПУСКАНЕ И ИЗПУСКАНЕ НА ВЪЗДУХ" + vbCrLf +
     "Тип 6   ВЪЗДУШНИК ЗА ВПУСКАНЕ И ЗАДЪРЖАНЕ  НА ВЪЗДУХ" + vbCrLf +
     "Тип 7   ГОЛЯМ РЕЗЕРВОАР ИЛИ СВОБОДНО ИЗТИЧАНЕ В АТМОСФЕРАТА. От хидравлична гледна точка, представя възел в който напора не се променя по време на хидравличния удар." + vbCrLf +
     "Тип 8   ИЗТИЧАНЕ ПРЕЗ ОТВОР ИЛИ НАСТАВКА. От хидравлична гледна точка, изтичане под налягане в атмосферата." + vbCrLf +
     "Тип 9   СПИРАТЕЛЕН КРАН РАЗПОЛОЖЕН ПРЕД ИЗТИЧАНЕ ПРЕЗ ОТВОР ИЛИ НАСТАВКА." + vbCrLf +
     "Тип 10   УДАРОУБИВАТЕЛ/УДАРОГАСИТЕЛ. Разликата между двата се определя от налягането на задействане." + vbCrLf +
     "Тип 11   УДАРОУБИВАТЕЛ РАЗПОЛОЖЕН ПРЕД ИЗТИЧАНЕ ПРЕЗ ОТВОР ИЛИ НАСТАВКА" + vbCrLf +
     "Тип 12   СПИРАТЕЛЕН КРАН И УДАРОУБИВАТЕЛ РАЗПОЛОЖЕНИ ПРЕД ИЗТИЧАНЕ ПРЕЗ ОТВОР ИЛИ НАСТАВКА" + vbCrLf +
     "Тип 13   РАБОТЕЩА ПОМПА (Не променя своите обороти по време на худравличния удар)" + vbCrLf +
     "Тип 14   СПИРАЩА ПОМПА (съоръжена с обратна клапа)" + vbCrLf +
     "Тип 15   СПИРАЩА ПОМПА (съоръжена с обратна клапа с байпас)" + vbCrLf +
     "Тип 16   СПИРАЩА ПОМПА С ПРОГРАМИРУЕМ ЗАТВОРЕН ОРГАН" + vbCrLf +
     "Тип 17   РАБОТЕЩА ПОМПА, С ВИНДКЕСЕЛ" + vbCrLf +
     "Тип 18   СПИРАЩА ПОМПА, С ВИНДКЕСЕЛ" + vbCrLf +
     "Тип 19   РАБОТЕЩА ПОМПА, С ВОДНА КУЛА" + vbCrLf +
     "Тип 20   СПИРАЩА ПОМПА, С ВОДНА КУЛА" + vbCrLf +
     "Тип 21   СПИРАЩА ПОМПА, С ОТКРИТ РЕЗЕРВОАР ЗА ВПУСКАНЕ НА ВОДА" + vbCrLf +
     "Тип 22   СПИРАЩА ПОМПА, СЪС ЗАТВОРЕН РЕЗЕРВОАР ЗА ВПУСКАНЕ НА ВОДА" + vbCrLf +
     "Тип 23   РАБОТЕЩА ПОМПА, С УДАРОУБИВАТЕЛ" + vbCrLf +
     "Тип 24   СПИРАЩА ПОМПА, С УДАРОУБИВАТЕЛ" + vbCrLf +
     "Тип 25   ВЕЦ ПРИ ЗАТВАРЯНЕ НА НАПРАВЛЯВАЩИЯ АПАРАТ" + vbCrLf +
     "Тип 26   ВЕЦ ПРИ АВАРИЙНО ИЗКЛЮЧВАНЕ НА ГЕНЕРАТОРА ОТ МРЕЖАТА" + vbCrLf +
     "Тип 27   ВЕЦ ПРИ ОТВАРЯНЕ НА НАПРАВЛЯВАЩИЯ АПАРАТ" + vbCrLf +
     "Тип 28   Запазен за други цели" + vbCrLf +
     "Тип 29   Запазен за други цели" + vbCrLf +
     "Тип 30   Запазен за други цели" + vbCrLf +
     "Тип 31   Запазен за други цели" + vbCrLf +
     "Тип 32   СПИРАЩА ВЪТРЕШНА ПОМПА (съоръжена с обратна клапа). Използва се когато помпата получава вода от един тръбопровод. Такива са случаите на помпена станция с дълга смукателна тръба или помпи разположени в серия (booster pump). Помпата трябва да се представи като участък Тип 4 на който първия възел да бъде Тип 32." + vbCrLf +
     "Тип 33   Запазен за други цели" + vbCrLf +
     "Тип 34   НЕПРОМЕНЯЩА СЕ ПО ВРЕМЕ НА ХИДРАВЛИЧНИЯ УДАР КОНСУМАЦИЯ НА ВОДА" + vbCrLf +
     "Тип 35   ИЗБОР НА ПОМПА (при известен дебит)" + vbCrLf +
     "Тип 36   ИЗБОР НА ПОМПА (при неизвестен дебит)" + vbCrLf +
     "Тип 37   ИЗБОР НА ПОМПА (при неизвестни напор и дебит)" + vbCrLf +
     "Тип 48   СПИРАЩА ВЪТРЕШНА ПОМПА С ПРОГРАМИРУЕМ ЗАТВОРЕН ОРГАН",
     "", ShowMsgImage.Info, "ТИПОВЕ ВЪЗЛИ")

    End Sub

    Private Sub DataGridView3_RowLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView3.RowLeave
        ' RowCount includes the new-row placeholder while adding is allowed. The placeholder goes
        ' once the move has ended: Mono's DataGridView ends the program when the row being entered,
        ' such as the placeholder after the tenth point, is removed during the move.
        If DataGridView3.RowCount > 10 Then BeginInvoke(Sub() CerrarFilaNueva(DataGridView3))
    End Sub
End Class
