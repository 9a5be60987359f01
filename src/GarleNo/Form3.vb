' Shows per-node results for the current model in a grid, one row for each index from 1 to cnudo.
' On load it stops when errores reports any error. Otherwise it builds an eight-column DataTable
' and fills it from module-level arrays between the calls to cu and rcu. It then attaches a
' DataGridTableStyle whose mapping names match the table and column names, and binds the grid. An
' early return calls neither cu nor rcu.
Imports System.Drawing.Printing

Public Class Form3
    ''' <summary>
    ''' Named TablaNodos because the table style below picks its layout by matching MappingName to
    ''' this name, so renaming one means renaming the other.
    ''' </summary>
    Dim myDataTable As New DataTable("TablaNodos")

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Form3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Returning here leaves the table with no columns, so the grid shows nothing.
        If errores() > 0 Then Exit Sub
        Me.Text += " - " + Nombre

        Dim myDataColumn As DataColumn

        ' Row-number column, marked unique; this holds because the loop below writes each index
        ' from 1 to cnudo exactly once.
        myDataColumn = New DataColumn()
        myDataColumn.DataType = Type.GetType("System.Int32")
        myDataColumn.ColumnName = "№"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = True
        myDataColumn.Unique = True
        myDataTable.Columns.Add(myDataColumn)

        myDataColumn = New DataColumn()
        myDataColumn.DataType = Type.GetType("System.String")
        myDataColumn.ColumnName = "Възел"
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
        myDataColumn.ColumnName = "Напор (м)"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False
        myDataTable.Columns.Add(myDataColumn)

        myDataColumn = New DataColumn()
        myDataColumn.DataType = Type.GetType("System.Single")
        myDataColumn.ColumnName = "Кота (м)"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False
        myDataTable.Columns.Add(myDataColumn)

        myDataColumn = New DataColumn()
        myDataColumn.DataType = Type.GetType("System.Single")
        myDataColumn.ColumnName = "Налягане (м)"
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

        ' Called before the arrays are read and paired with rcu at the end of this method. When
        ' cnudo is zero the loop does not run and the grid is bound to an empty table.
        cu()
        For i As Integer = 1 To cnudo
            Dim myDataRow As DataRow
            myDataRow = myDataTable.NewRow()
            myDataRow("№") = i
            myDataRow("Възел") = nudo(i)
            myDataRow("Тип") = tnudo(i)
            ' The description is looked up by the node's type code, so descn needs an entry for
            ' every value tnudo holds.
            myDataRow("Описание") = descn(tnudo(i))
            ' Format with "N" returns a string rounded to the current culture's default number of
            ' decimals, and the Single column converts it back when assigned.
            myDataRow("Напор (м)") = Format(h1(i), "N")
            myDataRow("Кота (м)") = zn(i)
            ' The pressure column is the head value minus the elevation value, e.g. 105.3 and 80
            ' give 25.3.
            myDataRow("Налягане (м)") = Format(h1(i) - zn(i), "N")
            ' The sign is flipped and the value scaled by 1000 for the l/s column, so an rhs of
            ' -0.0025 shows as 2.5.
            myDataRow("Дебит (л/с)") = Format(-1000 * rhs(i), "N")
            myDataTable.Rows.Add(myDataRow)
        Next


        Dim TableStyle As New DataGridTableStyle
        ' Must equal the DataTable's name for the grid to apply these column styles, just as each
        ' column's MappingName must equal a ColumnName.
        TableStyle.MappingName = "TablaNodos"

        Dim Col0 As New DataGridTextBoxColumn
        Col0.MappingName = "№"
        Col0.HeaderText = "№"
        ' Width is half a font height per header character: with a 13-pixel font this
        ' one-character header gives 6.5, which the Integer Width rounds to 6.
        Col0.Width = 0.5 * Col0.HeaderText.Length * Me.Font.GetHeight
        Col0.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(Col0)

        Dim Col1 As New DataGridTextBoxColumn
        Col1.MappingName = "Възел"
        Col1.HeaderText = "Възел"
        Col1.Width = Col1.HeaderText.Length * Me.Font.GetHeight
        Col1.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(Col1)

        Dim Col2 As New DataGridTextBoxColumn
        Col2.MappingName = "Тип"
        Col2.HeaderText = "Тип"
        Col2.Width = Col2.HeaderText.Length * Me.Font.GetHeight
        Col2.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(Col2)

        Dim Col3 As New DataGridTextBoxColumn
        Col3.MappingName = "Описание"
        Col3.HeaderText = "Описание"
        ' Description text runs longer than its header, so it gets a fixed 17 font heights instead
        ' of a width from the header length.
        Col3.Width = 17 * Me.Font.GetHeight
        Col3.Alignment = HorizontalAlignment.Left
        TableStyle.GridColumnStyles.Add(Col3)

        Dim Col4 As New DataGridTextBoxColumn
        Col4.MappingName = "Напор (м)"
        Col4.HeaderText = "Напор (м)"
        Col4.Width = 0.5 * Col4.HeaderText.Length * Me.Font.GetHeight
        Col4.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(Col4)

        Dim Col5 As New DataGridTextBoxColumn
        Col5.MappingName = "Кота (м)"
        Col5.HeaderText = "Кота (м)"
        Col5.Width = 0.5 * Col5.HeaderText.Length * Me.Font.GetHeight
        Col5.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(Col5)

        Dim Col6 As New DataGridTextBoxColumn
        Col6.MappingName = "Налягане (м)"
        Col6.HeaderText = "Налягане (м)"
        Col6.Width = 0.5 * Col6.HeaderText.Length * Me.Font.GetHeight
        Col6.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(Col6)


        Dim Col7 As New DataGridTextBoxColumn
        Col7.MappingName = "Дебит (л/с)"
        Col7.HeaderText = "Дебит (л/с)"
        Col7.Width = 0.5 * Col7.HeaderText.Length * Me.Font.GetHeight
        Col7.Alignment = HorizontalAlignment.Center
        TableStyle.GridColumnStyles.Add(Col7)

        DataGrid1.TableStyles.Add(TableStyle)

        ' Bind the DataGrid to the DataTable.
        DataGrid1.DataSource = myDataTable
        ' Runs only after the grid is bound, closing the pairing begun with cu.
        rcu()

    End Sub


End Class
