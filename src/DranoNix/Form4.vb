' Builds a per-segment table of steady-flow starting values and shows it in DataGrid1 when the
' form loads. Form4_Load creates the columns, choosing the coefficient column's name from formula.
' It then calls CU and calpre1 and fills one row per segment from shared arrays, deriving velocity
' from flow and diameter. Last, it attaches a grid style that maps the same column names, binds
' the table and calls rcu. Button2 closes the form, and Button1 shows a help text about checking
' that the starting conditions are consistent.
Imports System.ComponentModel
Imports System
Imports System.Data.SqlClient
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Data

Partial Public Class Form4
''' <summary>
''' The name "TablaTramos" must equal the MappingName of the style built on load, or the grid
''' ignores that style.
''' </summary>
Private myDataTable As DataTable = New DataTable("TablaTramos")

    'Дефиниране на таблицата с начални условия за участъците
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    'Дефиниране и изпълнение в момента на зареждане на формата
    Private Sub Form4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Заглавие
        Me.Text = Me.Text & " - " & Nombre
        Dim column As New DataColumn()
        Dim intcont As Integer
        ' Reused for each row. They hold the segment's coefficient and diameter, both looked up
        ' through indice.
        Dim coef, diam As Single

        'Номер на участъка
        column.DataType = System.Type.GetType("System.Int32")
        column.ColumnName = "№"
        column.AutoIncrement = False
        ' ReadOnly still allows setting the number on each detached new row. Unique makes a
        ' repeated segment number fail when the row is added.
        column.ReadOnly = True
        column.Unique = True
        myDataTable.Columns.Add(column)

        'Име на участъка
        column = New DataColumn()
        column.DataType = System.Type.GetType("System.String")
        column.ColumnName = "Участък"
        column.AutoIncrement = False
        column.ReadOnly = False
        column.Unique = False
        myDataTable.Columns.Add(column)

        'Описание на типа на участъка
        column = New DataColumn()
        column.DataType = System.Type.GetType("System.Int16")
        column.ColumnName = "Тип"
        column.AutoIncrement = False
        column.ReadOnly = False
        column.Unique = False
        myDataTable.Columns.Add(column)

        'Име на възел в началото на участъка
        column = New DataColumn()
        column.DataType = System.Type.GetType("System.String")
        column.ColumnName = "От възел"
        column.AutoIncrement = False
        column.ReadOnly = False
        column.Unique = False
        myDataTable.Columns.Add(column)

        'Име на възел в края на участъка
        column = New DataColumn()
        column.DataType = System.Type.GetType("System.String")
        column.ColumnName = "До възел"
        column.AutoIncrement = False
        column.ReadOnly = False
        column.Unique = False
        myDataTable.Columns.Add(column)

        'Дължина на участъка
        column = New DataColumn()
        column.DataType = System.Type.GetType("System.Single")
        column.ColumnName = "Дължина (м)"
        column.AutoIncrement = False
        column.ReadOnly = False
        column.Unique = False
        myDataTable.Columns.Add(column)

        'Грапавина, коефициент Хазен-Уилямс или коефициент на Mаннинг.
        column = New DataColumn()
        column.DataType = System.Type.GetType("System.Single")
        ' The coefficient column's name depends on formula: "H" gives the Hazen-Williams C, "M"
        ' gives Manning's n, and "D" or an empty value gives roughness in mm. The same three-way
        ' choice is repeated when rows are filled and when cs7 is mapped. All three must stay in
        ' step, because the name is the only link between them.
        Select Case formula
            Case "H"
                column.ColumnName = "C на Хазен-Уилямс"
            Case "M"
                column.ColumnName = "n на Манинг"
            Case "D", ""
                column.ColumnName = "Грапавина (мм)"
        End Select
        column.AutoIncrement = False
        column.ReadOnly = False
        column.Unique = False
        myDataTable.Columns.Add(column)


        'Диамер
        column = New DataColumn()
        column.DataType = System.Type.GetType("System.Single")
        column.ColumnName = "Диаметър (мм)"
        column.AutoIncrement = False
        column.ReadOnly = False
        column.Unique = False
        myDataTable.Columns.Add(column)

        'Дебит
        column = New DataColumn()
        column.DataType = System.Type.GetType("System.Single")
        column.ColumnName = "Дебит (л/с)"
        column.AutoIncrement = False
        column.ReadOnly = False
        column.Unique = False
        myDataTable.Columns.Add(column)

        'Скорост
        column = New DataColumn()
        column.DataType = System.Type.GetType("System.Single")
        column.ColumnName = "Скорост (м/с)"
        column.AutoIncrement = False
        column.ReadOnly = False
        column.Unique = False
        myDataTable.Columns.Add(column)

        'Загуба на напор
        column = New DataColumn()
        column.DataType = System.Type.GetType("System.Single")
        column.ColumnName = "Загуба на напор (м)"
        column.AutoIncrement = False
        column.ReadOnly = False
        column.Unique = False
        myDataTable.Columns.Add(column)

        ' CU and calpre1 run before any segment array is read, so the rows show the state they
        ' leave behind.
        CU()
        calpre1()

        ' One row per segment, from 1 to ctramo. Zero segments leave the table empty.
        For intcont = 1 To ctramo
            ' cc and dia are indexed through indice, not directly by the segment number.
            coef = cc(indice(intcont))
            diam = dia(indice(intcont))
            Dim Vel As Single
            ' A zero diameter gives zero velocity, instead of the Infinity or NaN that the Single
            ' division would produce.
            If diam = 0 Then
                Vel = 0.0
            Else
                ' 0.7854 is π/4, so the divisor is the pipe's cross-section area. With qo = 0.01
                ' and diam = 0.1, the area is 0.007854 and the velocity is about 1.27. Abs drops
                ' the sign, so flow direction shows only in the flow column.
                Vel = Math.Abs(qo(intcont)) / (0.7854 * (diam ^ 2))
            End If
            Dim myDataRow As DataRow
            myDataRow = myDataTable.NewRow()
            myDataRow("№") = intcont
            myDataRow("Участък") = tramo(intcont)
            myDataRow("Тип") = TTRAMO(intcont)
            ' nudos holds each segment's start node number in column 1 and its end node number in
            ' column 2. Both are turned into names through nudo.
            myDataRow("От възел") = nudo(nudos(intcont, 1))
            myDataRow("До възел") = nudo(nudos(intcont, 2))
            myDataRow("Дължина (м)") = longi(intcont)
            Select Case formula
                Case "H"
                    myDataRow("C на Хазен-Уилямс") = coef
                Case "M"
                    myDataRow("n на Манинг") = coef
                Case "D", ""
                    myDataRow("Грапавина (мм)") = coef
            End Select
            ' The diameter is held in metres and shown in millimetres, so 0.1 becomes 100.
            myDataRow("Диаметър (мм)") = diam * 1000
            ' The flow keeps its sign and is scaled by 1000 for litres per second: 0.01 shows as
            ' 10.00. The "N" format rounds it as text before it is stored.
            myDataRow("Дебит (л/с)") = Format(qo(intcont) * 1000, "N")
            myDataRow("Скорост (м/с)") = Format(Vel, "N")
            myDataRow("Загуба на напор (м)") = Format(perd(intcont), "N")
            myDataTable.Rows.Add(myDataRow)
        Next


        Dim ts1 As New System.Windows.Forms.DataGridTableStyle
        ts1.MappingName = "TablaTramos"
        Dim cs1 As New System.Windows.Forms.DataGridTextBoxColumn
        cs1.MappingName = "№"
        cs1.HeaderText = "№" & " " & " "
        ' Width is 0.5 × header length × font height. Trailing spaces in several headers only add
        ' width: the three-character "№  " at a font height of 13 gives 19.5, which CInt rounds to
        ' 20.
        cs1.Width = CInt(0.5 * (cs1.HeaderText.Length) * Me.Font.GetHeight)
        cs1.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        ts1.GridColumnStyles.Add(cs1)
        Dim cs2 As New System.Windows.Forms.DataGridTextBoxColumn
        cs2.MappingName = "Участък"
        cs2.HeaderText = "Участък"
        ' This is the only column here sized at a full font height per header character.
        cs2.Width = CInt(cs2.HeaderText.Length * Me.Font.GetHeight)
        cs2.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        ts1.GridColumnStyles.Add(cs2)
        Dim cs3 As New System.Windows.Forms.DataGridTextBoxColumn
        cs3.MappingName = "Тип"
        cs3.HeaderText = "Тип "
        ' The trailing space makes "Тип " four characters long, giving 0.5 × 4 × font height.
        cs3.Width = CInt(0.5 * (cs3.HeaderText.Length) * Me.Font.GetHeight)
        cs3.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        ts1.GridColumnStyles.Add(cs3)
        Dim cs4 As New System.Windows.Forms.DataGridTextBoxColumn
        cs4.MappingName = "От възел"
        cs4.HeaderText = "От възел  "
        cs4.Width = CInt(0.5 * (cs4.HeaderText.Length) * Me.Font.GetHeight)
        cs4.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        ts1.GridColumnStyles.Add(cs4)
        Dim cs5 As New System.Windows.Forms.DataGridTextBoxColumn
        cs5.MappingName = "До възел"
        cs5.HeaderText = "До възел  "
        cs5.Width = CInt(0.5 * (cs5.HeaderText.Length) * Me.Font.GetHeight)
        cs5.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        ts1.GridColumnStyles.Add(cs5)
        Dim cs6 As New System.Windows.Forms.DataGridTextBoxColumn
        cs6.MappingName = "Дължина (м)"
        cs6.HeaderText = "Дължина (м) "
        cs6.Width = CInt(0.5 * (cs6.HeaderText.Length) * Me.Font.GetHeight)
        cs6.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        ts1.GridColumnStyles.Add(cs6)
        Dim cs7 As New System.Windows.Forms.DataGridTextBoxColumn
        ' The mapping must match the coefficient column created above for the same formula, or the
        ' column will not appear. For "M" only the header text differs from the column name.
        Select Case formula
            Case "H"
                cs7.MappingName = "C на Хазен-Уилямс"
                cs7.HeaderText = "C на Хазен-Уилямс"
            Case "M"
                cs7.MappingName = "n на Манинг"
                cs7.HeaderText = "n на Manning"
            Case "D", ""
                cs7.MappingName = "Грапавина (мм)"
                cs7.HeaderText = "Грапавина (мм)"
        End Select
        ' Fixed at 8 font heights, because the header length changes with formula.
        cs7.Width = CInt(8 * Me.Font.GetHeight)
        cs7.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        ts1.GridColumnStyles.Add(cs7)
        Dim cs8 As New System.Windows.Forms.DataGridTextBoxColumn
        cs8.MappingName = "Диаметър (мм)"
        cs8.HeaderText = "Диаметър (мм) "
        cs8.Width = CInt(0.5 * (cs8.HeaderText.Length) * Me.Font.GetHeight)
        cs8.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        ts1.GridColumnStyles.Add(cs8)
        Dim cs9 As New System.Windows.Forms.DataGridTextBoxColumn
        cs9.MappingName = "Дебит (л/с)"
        cs9.HeaderText = "Дебит (л/с) "
        cs9.Width = CInt(0.5 * (cs9.HeaderText.Length) * Me.Font.GetHeight)
        cs9.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        ts1.GridColumnStyles.Add(cs9)
        Dim cs10 As New System.Windows.Forms.DataGridTextBoxColumn
        cs10.MappingName = "Скорост (м/с)"
        cs10.HeaderText = "Скорост (м/с) "
        cs10.Width = CInt(0.5 * (cs10.HeaderText.Length) * Me.Font.GetHeight)
        cs10.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        ts1.GridColumnStyles.Add(cs10)
        Dim cs11 As New System.Windows.Forms.DataGridTextBoxColumn
        cs11.MappingName = "Загуба на напор (м)"
        cs11.HeaderText = "Загуба на напор (м) "
        cs11.Width = CInt(0.5 * (cs11.HeaderText.Length) * Me.Font.GetHeight)
        cs11.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        ts1.GridColumnStyles.Add(cs11)
        DataGrid1.TableStyles.Add(ts1)

        DataGrid1.DataSource = myDataTable
        ' rcu runs last, after the table is bound to the grid.
        rcu()

    End Sub
    'Текст за упътване при проверка за несъвместимост на началните условия
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The help text matches Form3's except for the title passed to ShowMsg. It only explains
        ' the check and performs none.
        Dim strmessage = "Тук можете да проверите съвместимостта на дадените начални условия на хидравличния удар." & vbCrLf & vbCrLf
        strmessage &= "Началните условия са условията на стационарно течение в момента в който започва хидравличния удар." & vbCrLf & vbCrLf
        strmessage &= "В случай на несъвместимост ще се появи съответно съобщение" & "." & vbCrLf & vbCrLf
        strmessage &= "Най-честата причина за несъвместимост са неточни или протеворечиви стойности на дебита в тръбопроводните участъци." & vbCrLf & vbCrLf
        strmessage &= "Препоръчва се тези да бъдат определени чрез моделиране на стационарното течение, посредством ..., Епанет, или друг подобен софтуер." & vbCrLf & vbCrLf
        strmessage &= "Незначителна несъвместимост обаче е допустима."

        ShowMsg(strmessage, ShowMsgImage.Info, "ПРОВЕРКА ЗА НЕСЪВМЕСТИМОСТ НА НАЧАЛНИТЕ УСЛОВИЯ")
    End Sub
End Class
