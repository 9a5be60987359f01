' Builds a per-node table of steady-flow starting values and shows it in DataGrid1 when the form
' loads. Form3_Load first creates the DataTable columns. It then calls CU and calpre1 and fills
' one row per node from shared arrays. Next it attaches a grid style whose mappings repeat the
' column names, binds the table and finally calls rcu. The column-name strings act as keys in
' three places: column creation, row filling and grid mapping. Button2 closes the form, and
' Button1 shows a help text about checking that the starting conditions are consistent.
Option Explicit On

Imports System.ComponentModel
Imports System
Imports System.Data.SqlClient
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Data

Partial Public Class Form3
''' <summary>
''' Named "TablaNodos" so that the DataGridTableStyle built on load, whose MappingName is the same
''' string, applies to it. The table gets its columns only in Form3_Load.
''' </summary>
Private myDataTable As DataTable = New DataTable("TablaNodos")

    'Дефиниране на таблицата с начални условия за възлите
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    'Дефиниране и изпълнение в момента на зареждане на формата
    Private Sub Form3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Заглавие
        Me.Text = Me.Text & " - " & Nombre
        ' One variable is reused for every column, and each block assigns a fresh DataColumn
        ' before adding it. Renaming a column here also means renaming its row key in the fill
        ' loop and its MappingName in the grid style.
        Dim column As New DataColumn()

        'Номер на възела
        column.DataType = System.Type.GetType("System.Int32")
        column.ColumnName = "№"
        column.AutoIncrement = False
        ' ReadOnly still lets the loop set this value on each new row before Rows.Add; it only
        ' blocks later edits. Unique makes a repeated number raise a constraint error on Add.
        column.ReadOnly = True
        column.Unique = True
        myDataTable.Columns.Add(column)

        'Име на възела
        column = New DataColumn()
        column.DataType = System.Type.GetType("System.String")
        column.ColumnName = "Възел"
        column.AutoIncrement = False
        column.ReadOnly = False
        column.Unique = False
        myDataTable.Columns.Add(column)

        'Номер на описанието
        column = New DataColumn()
        column.DataType = System.Type.GetType("System.Int16")
        column.ColumnName = "Тип"
        column.AutoIncrement = False
        column.ReadOnly = False
        column.Unique = False
        myDataTable.Columns.Add(column)

        'Описание
        column = New DataColumn()
        column.DataType = System.Type.GetType("System.String")
        column.ColumnName = "Описание"
        column.AutoIncrement = False
        column.ReadOnly = False
        column.Unique = False
        myDataTable.Columns.Add(column)

        column = New DataColumn()
        column.DataType = System.Type.GetType("System.Single")
        column.ColumnName = "Кота.Пиезом.(м)"
        column.AutoIncrement = False
        column.ReadOnly = False
        column.Unique = False
        myDataTable.Columns.Add(column)

        'Котата на тръбата в участъка
        column = New DataColumn()
        column.DataType = System.Type.GetType("System.Single")
        column.ColumnName = "Кота Тръб.(м)"
        column.AutoIncrement = False
        column.ReadOnly = False
        column.Unique = False
        myDataTable.Columns.Add(column)

        'Налягане в участъка
        column = New DataColumn()
        column.DataType = System.Type.GetType("System.Single")
        column.ColumnName = "Налягане (м)"
        column.AutoIncrement = False
        column.ReadOnly = False
        column.Unique = False
        myDataTable.Columns.Add(column)

        'Дебита в участъка
        column = New DataColumn()
        column.DataType = System.Type.GetType("System.Single")
        column.ColumnName = "Дебит (л/с)"
        column.AutoIncrement = False
        column.ReadOnly = False
        column.Unique = False
        myDataTable.Columns.Add(column)

        ' CU and calpre1 run before any shared array is read, so the rows reflect the state they
        ' leave behind. rcu runs only after the grid is bound.
        CU()
        calpre1()

        Dim intcont As Integer
        ' Arrays are read from index 1 to cnudo. A cnudo of zero adds no rows, and the grid shows
        ' headers only.
        For intcont = 1 To cnudo
            Dim myDataRow As DataRow
            myDataRow = myDataTable.NewRow()
            myDataRow("№") = intcont
            myDataRow("Възел") = nudo(intcont)
            myDataRow("Тип") = tnudo(intcont)
            ' The node's type code also serves as the index into descn, so every type used needs a
            ' description entry.
            myDataRow("Описание") = descn(tnudo(intcont))
            myDataRow("Кота.Пиезом.(м)") = Format(hn(intcont), "N")
            myDataRow("Кота Тръб.(м)") = zn(intcont)
            ' Pressure is piezometric head minus pipe elevation, both in metres. With hn = 105.5
            ' and zn = 100 the cell shows 5.50.
            myDataRow("Налягане (м)") = Format(hn(intcont) - zn(intcont), "N")
            ' Scaled by 1000 for the litres-per-second column, so qn = 0.012 shows as 12.00.
            myDataRow("Дебит (л/с)") = Format(qn(intcont) * 1000, "N")
            myDataTable.Rows.Add(myDataRow)
        Next


        ' The grid applies this style only because its MappingName equals the DataTable's name.
        Dim ts1 As New System.Windows.Forms.DataGridTableStyle
        ts1.MappingName = "TablaNodos"
        Dim cs1 As New System.Windows.Forms.DataGridTextBoxColumn
        cs1.MappingName = "№"
        cs1.HeaderText = "№" & " " & " "
        ' Width scales with header length and font height. For the three-character header and a
        ' font height of 13, 0.5 × 3 × 13 = 19.5, which CInt rounds to 20. The trailing spaces
        ' only widen the column.
        cs1.Width = CInt(0.50 * (cs1.HeaderText.Length) * Me.Font.GetHeight)
        cs1.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        ts1.GridColumnStyles.Add(cs1)

        Dim cs2 As New System.Windows.Forms.DataGridTextBoxColumn
        cs2.MappingName = "Възел"
        cs2.HeaderText = "Възел"
        cs2.Width = CInt(cs2.HeaderText.Length * Me.Font.GetHeight)
        cs2.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        ts1.GridColumnStyles.Add(cs2)

        Dim cs3 As New System.Windows.Forms.DataGridTextBoxColumn
        cs3.MappingName = "Тип"
        cs3.HeaderText = "Тип"
        cs3.Width = CInt(cs3.HeaderText.Length * Me.Font.GetHeight)
        cs3.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        ts1.GridColumnStyles.Add(cs3)

        Dim cs4 As New System.Windows.Forms.DataGridTextBoxColumn
        cs4.MappingName = "Описание"
        cs4.HeaderText = "Описание"
        ' Description text runs longer than its header, so the width is a fixed 17 font heights.
        cs4.Width = CInt(17 * Me.Font.GetHeight)
        cs4.Alignment = System.Windows.Forms.HorizontalAlignment.Left
        ts1.GridColumnStyles.Add(cs4)

        Dim cs5 As New System.Windows.Forms.DataGridTextBoxColumn
        cs5.MappingName = "Кота.Пиезом.(м)"
        cs5.HeaderText = "Кота.Пиезом.(м)"
        cs5.Width = CInt(0.5 * (cs5.HeaderText.Length) * Me.Font.GetHeight)
        cs5.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        ts1.GridColumnStyles.Add(cs5)

        Dim cs6 As New System.Windows.Forms.DataGridTextBoxColumn
        cs6.MappingName = "Кота Тръб.(м)"
        cs6.HeaderText = "Кота Тръб.(м)"
        cs6.Width = CInt(0.5 * (cs6.HeaderText.Length) * Me.Font.GetHeight)
        cs6.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        ts1.GridColumnStyles.Add(cs6)

        Dim cs7 As New System.Windows.Forms.DataGridTextBoxColumn
        cs7.MappingName = "Налягане (м)"
        cs7.HeaderText = "Налягане (м)"
        cs7.Width = CInt(0.5 * (cs7.HeaderText.Length) * Me.Font.GetHeight)
        cs7.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        ts1.GridColumnStyles.Add(cs7)

        Dim cs8 As New System.Windows.Forms.DataGridTextBoxColumn
        cs8.MappingName = "Дебит (л/с)"
        cs8.HeaderText = "Дебит (л/с)"
        cs8.Width = CInt(0.5 * (cs8.HeaderText.Length) * Me.Font.GetHeight)
        cs8.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        ts1.GridColumnStyles.Add(cs8)

        DataGrid1.TableStyles.Add(ts1)
        DataGrid1.DataSource = myDataTable
        rcu()
    End Sub
    'Текст за упътване при проверка за съвместимост на началните условия
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Paragraphs are appended with blank lines between them and shown through ShowMsg with the
        ' info image and a title. The handler explains the check but performs none itself.
        Dim strmessage = "Тук можете да проверите съвместимостта на дадените начални условия на хидравличния удар." & vbCrLf & vbCrLf
        strmessage &= "Началните условия са условията на стационарно течение в момента в който започва хидравличния удар." & vbCrLf & vbCrLf
        strmessage &= "В случай на несъвместимост ще се появи съответно съобщение" & "." & vbCrLf & vbCrLf
        strmessage &= "Най-честата причина за несъвместимост са неточни или протеворечиви стойности на дебита в тръбопроводните участъци." & vbCrLf & vbCrLf
        strmessage &= "Препоръчва се тези да бъдат определени чрез моделиране на стационарното течение, посредством ..., Епанет, или друг подобен софтуер." & vbCrLf & vbCrLf
        strmessage &= "Незначителна несъвместимост обаче е допустима."

        ShowMsg(strmessage, ShowMsgImage.Info, "ПРОВЕРКА ЗА СЪВМЕСТИМОСТ НА НАЧАЛНИТЕ УСЛОВИЯ")
    End Sub

End Class
