' Shows the convergence history of a hydraulic network calculation in a grid and lets the user
' copy that history to the clipboard. When the form loads, ahcp computes link coefficients, a
' reverse Cuthill–McKee node ordering and an envelope (profile) matrix layout. ahai then solves a
' linear first estimate of the node heads, and ahps refines those heads with repeated Newton-style
' steps, adding one row of accuracy figures to myDataTable per step. Every linear solve runs the
' same chain: cvcse pins boundary rows, esfct factors the matrix, elslv and euslv substitute
' forward and backward, and permv puts the result back into node order. Most network data lives in
' shared arrays (nudos, h1, k, rhs and others) that several routines read and write, so the calls
' in Form8_Load must keep their order.
Imports System.Text

Public Class Form8

    ''' <summary>
    ''' Holds one row per solver step. ahps clears and refills it, DataGridView1 binds to it and
    ''' Button1_Click exports it. ahps writes each row through the exact column names created in
    ''' Form8_Load, so a renamed column must be renamed in both places.
    ''' </summary>
    Private myDataTable As New DataTable("TablaValores")

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Adds a read-only integer column named "№" to the shared table, but only when errores()
    ''' returns zero or less. Unique = True makes the table reject a second row with the same value
    ''' in this column.
    ''' </summary>
    Public Sub MostrarTablaValores(ByVal n As Integer)

        If errores() > 0 Then
            Exit Sub
        End If

        ' Create new DataColumn, set DataType, ColumnName and add to DataTable.    
        Dim myDataColumn As New DataColumn
        myDataColumn.DataType = System.Type.GetType("System.Int32")
        myDataColumn.ColumnName = "№"
        myDataColumn.AutoIncrement = False
        myDataColumn.ReadOnly = True
        myDataColumn.Unique = True

        ' Add the Column to the DataColumnCollection.
        myDataTable.Columns.Add(myDataColumn)

    End Sub

    ''' <summary>
    ''' Builds a tab-separated text copy of the iteration table and puts it on the clipboard. The
    ''' text has two title lines (the second with the file name from Nombre), a header line of
    ''' column names and then one line per row. Every field is followed by a tab, including the last
    ''' one on a line, so a paste into a spreadsheet gives one cell per value. Passing True to
    ''' SetDataObject keeps the data on the clipboard after the application exits.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim nwb As New System.Text.StringBuilder

        nwb.Append("Итерации" & vbCrLf)

        nwb.Append("Файл: " & Nombre & vbCrLf & vbCrLf)
        ' Column names form the header line in the table's column order, which is the order used
        ' for each data line below.
        For n = 0 To myDataTable.Columns.Count - 1

            If Not IsDBNull(myDataTable.Columns(n).ColumnName) Then
                nwb.Append(myDataTable.Columns(n).ColumnName)
            End If

            nwb.Append(vbTab)

        Next

        nwb.Append(vbCrLf)
        ' Rows come out in table order, which is the order in which ahps added them, one per step.
        For i = 0 To myDataTable.Rows.Count - 1
            For j = 0 To myDataTable.Columns.Count - 1

                nwb.Append(myDataTable.Rows(i)(j) & vbTab)

            Next
            nwb.Append(vbCrLf)
        Next

        Clipboard.SetDataObject(nwb.ToString, True)

        ShowMsg("Таблицата се откопира в Клипборда." & vbCrLf & "Можете да я въведете в някой документ.", "", ShowMsgImage.Alert, "")

    End Sub

    ''' <summary>
    ''' Runs the whole calculation when the form opens, provided errores() returns zero. It builds
    ''' the three grid columns, allocates the ordering and envelope arrays, then calls ahcp and
    ''' ahai, and calls ahps only after a successful first solve. ahcp must come first: ahai needs
    ''' the coefficients in k, the permutation arrays perm and invp, the envelope index xenv and
    ''' envsze. The heads that ahai leaves in h1 are the starting point for ahps.
    ''' </summary>
    Private Sub Form8_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' esfct writes iflag only when it meets a non-positive pivot, so iflag is cleared here. A
        ' nonzero value left from an earlier run would make ahai return before writing heads and
        ' would skip the iterations.
        iflag = 0
        If errores() = 0 Then
            Dim invp() As Integer

            ' Create new DataColumn, set DataType, ColumnName and add to DataTable.    
            Dim myDataColumn As New DataColumn
            myDataColumn.DataType = System.Type.GetType("System.Int32")
            ' Iteration numbers must be unique in the table. ahps clears the table before each
            ' outer pass because its step count restarts at 1 on each pass.
            myDataColumn.ColumnName = "Итерация"
            myDataColumn.AutoIncrement = False
            myDataColumn.ReadOnly = True
            myDataColumn.Unique = True

            ' Add the Column to the DataColumnCollection.
            myDataTable.Columns.Add(myDataColumn)

            ' Both accuracy columns are writable Single columns. ahps fills them through these
            ' exact header strings, so the strings here and in ahps must stay identical.
            myDataColumn = New DataColumn
            myDataColumn.DataType = System.Type.GetType("System.Single")
            myDataColumn.ColumnName = "Точност в напора H (м)"
            myDataColumn.AutoIncrement = False
            myDataColumn.ReadOnly = False
            myDataColumn.Unique = False
            myDataTable.Columns.Add(myDataColumn)

            myDataColumn = New DataColumn
            myDataColumn.DataType = System.Type.GetType("System.Single")
            myDataColumn.ColumnName = "Точност в сума дебит във възли (л/с)"
            myDataColumn.AutoIncrement = False
            myDataColumn.ReadOnly = False
            myDataColumn.Unique = False
            myDataTable.Columns.Add(myDataColumn)

            Dim perm() As Integer
            Dim TableStyle As New DataGridTableStyle
            TableStyle.MappingName = "Итерации"

            Dim NumeroColumnStyle As New DataGridTextBoxColumn
            NumeroColumnStyle.MappingName = "Итерация"
            NumeroColumnStyle.HeaderText = "Итерация"
            NumeroColumnStyle.Alignment = HorizontalAlignment.Center
            TableStyle.GridColumnStyles.Add(NumeroColumnStyle)

            Dim H_ColumnStyle As New DataGridTextBoxColumn
            H_ColumnStyle.MappingName = "Точност в напора H (м)"
            H_ColumnStyle.HeaderText = "Точност в напора H (м)"
            H_ColumnStyle.Alignment = HorizontalAlignment.Center
            TableStyle.GridColumnStyles.Add(H_ColumnStyle)

            Dim QA_ColumnStyle As New DataGridTextBoxColumn
            QA_ColumnStyle.MappingName = "Точност в сума дебит във възлите (л/с)"
            QA_ColumnStyle.HeaderText = "Точност в сума дебит във възлите (л/с)"
            TableStyle.GridColumnStyles.Add(QA_ColumnStyle)

            ' Use DataGridView control to display table data in window
            DataGridView1.DataSource = myDataTable

            ' AutoResizeColumns first sizes the columns to their content and headers; Fill mode
            ' then stretches them across the grid width.
            DataGridView1.AutoResizeColumns()
            DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

            ' invp needs cnudo + 1 entries because ahcp first uses it as a list of level starts
            ' and writes invp(nlvl + 1), where nlvl can reach cnudo. xenv needs cnudo + 1 entries
            ' because row i of the envelope ends just before xenv(i + 1), and that includes the
            ' last row. All arrays here are indexed from 1 to their count.
            ReDim invp(cnudo + 1)
            ReDim perm(cnudo)
            Dim xenv(cnudo + 1) As Integer
            ' ahcp writes one coefficient per link into k, and ahai writes the first head estimate
            ' per node into h1.
            ReDim k(ctramo)
            ReDim h1(cnudo)

            cu()

            rhs(1) = 0
            ' A zero is treated as "not set", giving 50 steps and an accuracy of 0.005. ahps stops
            ' when the largest node imbalance is below eps / 1000, so the default means 5e-6 in
            ' solver units, or 0.005 after the ×1000 scaling used for the л/с column.
            If maxiter = 0 Then maxiter = 50
            If eps = 0 Then eps = 0.005

            ' The form is shown before solving, so the grid is already visible while ahps adds and
            ' repaints one row per step.
            Me.Show()
            ' Produces k, perm (solver position → node), invp (node → solver position), xenv,
            ' envsze and the curve and valve coefficients that ahcp stores back into ee.
            ahcp(cnudo, ctramo, envsze, nudos, indice, cc, dia, TTRAMO, longi, _
                 tnudo, ee, ijoe, k, invp, perm, xenv, formula)

            ' Assembles and solves the linear first estimate. On a non-positive pivot, iflag holds
            ' the failing solver row and h1 is left as it was.
            ahai(cnudo, ctramo, envsze, iflag, nudos, TTRAMO, indice, dia, longi, _
                 qdistr, k, zn, tnudo, ee, ijoe, invp, perm, xenv, h1, ket7)

            ' Iteration runs only after a successful first factorization. Otherwise message 2 is
            ' shown for the node at row iflag of the solver's order, nudo(perm(iflag)).
            If iflag = 0 Then
                ahps(cnudo, ctramo, envsze, maxiter, eps, 10, nudos, longi, qdistr, _
                     TTRAMO, indice, k, zn, tnudo, ee, ijoe, h1, invp, perm, xenv, qo, rhs, _
                     cc, dia, formula, reajuste, ket7)
            Else
                mensaje = 2
                pantalla3(mensaje, 0, envsze, 0, eps, DIFMAX, nudo(perm(iflag)))
            End If

            rcu()

        End If

    End Sub

    ''' <summary>
    ''' Builds and solves a linear system for a first set of node heads, treating each link as a
    ''' conductance ra whose flow is proportional to the head difference. For each link, ra is added
    ''' to the diagonal entries of both end rows and subtracted from their shared envelope entry,
    ''' which gives a symmetric matrix in solver order. Node boundary conditions come next, either
    ''' as fixed heads through cvcse or as flows placed in the right-hand side. The system is then
    ''' factored, solved and put back into node order, and the heads are copied to h1 before
    ''' GastosEnTramos derives link flows from them.
    ''' </summary>
    Public Sub ahai(ByVal cnudo As Integer, ByVal ctramo As Integer, ByVal _
                   envsze As Integer, ByRef iflag As Short, ByVal nudos(,) As Integer, _
                   ByVal TTRAMO() As Integer, ByVal indice() As Integer, ByVal dia() As Single, _
                   ByVal longi() As Single, ByVal QDISTR() As Single, ByVal k() As Single, _
                   ByVal zn() As Single, ByVal tnudo() As Integer, ByVal ee() As Single, _
                   ByVal ijoe() As Integer, ByVal invp() As Integer, ByVal perm() As Integer, _
                   ByVal xenv() As Integer, ByVal h1() As Double, ByVal ket7 As Single)

        Dim roc, wtsum, ra As Single
        Dim sdiag(cnudo) As Single
        ' rhs is the shared right-hand side, reallocated here with cnudo + 1 entries; after the
        ' solve it holds the heads.
        ReDim rhs(cnudo)
        ' ReDim Preserve gives the local QDISTR at least ctramo + 1 elements, so QDISTR(iv) can be
        ' indexed for every link. It rebinds only the ByVal parameter, so the caller's array is
        ' not resized.
        ReDim Preserve QDISTR(ctramo)
        ' senv holds the strict lower triangle in envelope form, laid out by xenv as computed in
        ' ahcp.
        Dim senv(envsze + 1) As Single
        Dim vol, AporteAlturas As Single
        Dim iend, lookc, lookr, row, posit As Integer
        Dim indj As Short
        Dim ist, ndiag, colum, lkndep As Integer
        Dim nfuente As Short
        Dim ValorCaudal, DiferenciaAlturas As Single
        Dim iv As Integer

        For row = 1 To envsze
            senv(row) = 0
        Next row

        For row = 1 To cnudo
            sdiag(row) = 0
            rhs(row) = 0
        Next row

        ' modifica la matriz para todos los demás tramos    
        For iv = 1 To ctramo

            ' row and colum are original node numbers, while lookc and lookr are their rows in the
            ' reordered system. Every matrix and rhs entry in this routine is written at lookc and
            ' lookr.
            row = nudos(iv, 1)
            colum = nudos(iv, 2)
            lookc = invp(row)
            lookr = invp(colum)

            Select Case TTRAMO(iv)
                ' ahcp sets longi to 0 for these links, so on this first solve they all conduct
                ' with k. The flow routines later switch longi between 0 and 1 as the head
                ' difference changes sign, and a nonzero longi leaves the link out of the matrix.
                Case 2
                    ' Tramo tipo resistencia (válvula parcialmente cerrada)
                    If longi(iv) = 0 Then
                        ra = k(iv)
                    Else
                        ra = 0
                    End If

                ' Uses a fixed 0.1 in place of a per-link value, with the diameter of entry
                ' |indice(iv)|. Example: D = 0.2 gives 0.7854·0.04 = 0.031416, and 19.62·0.031416²
                ' ≈ 0.019364, so roc ≈ 5.164 and ra ≈ 0.440.
                Case 6
                    indj = CShort(Math.Abs(indice(iv)))
                    roc = 0.1 / (19.62 * (0.7854 * dia(indj) ^ 2) ^ 2)
                    ra = 1 / Math.Sqrt(roc)

                ' This link adds no conductance (ra = 0). Instead, the fixed flow ee(lkndep + 36),
                ' read at the entry of the link's first node, is taken out of the first node's
                ' equation and added to the second node's equation.
                Case 4
                    ' Una válvula reguladora de presión
                    lkndep = ijoe(row)
                    ValorCaudal = ee(lkndep + 36)
                    rhs(lookc) = rhs(lookc) - ValorCaudal
                    rhs(lookr) = rhs(lookr) + ValorCaudal
                    ra = 0

                Case 7
                    ' Valvula de resistencia cinética
                    ra = ket7

                Case Else
                    ra = k(iv)
            End Select

            ' añade el coef. del tramo a la diag para row & colum
            sdiag(lookc) = sdiag(lookc) + ra
            sdiag(lookr) = sdiag(lookr) + ra

            ' pone el coef. del tramo en su posición 
            If lookc > lookr Then
                iend = lookc
                ist = lookr
            Else
                iend = lookr
                ist = lookc
            End If

            posit = xenv(iend + 1) - (iend - ist)
            senv(posit) = senv(posit) - ra ' quita porque el termino fijo viene al otro lado
            ' Half of the link's distributed draw QDISTR·longi is charged to each end node. A link
            ' with QDISTR = 0.001 and length 100 takes 0.05 from the right-hand side at each end.
            rhs(lookc) = rhs(lookc) - (0.5 * QDISTR(iv) * longi(iv)) ' ya que en la Ec. de Hazen-Williams se calcula el caudal 
            rhs(lookr) = rhs(lookr) - (0.5 * QDISTR(iv) * longi(iv)) ' que recorre una conducción, sin incluir con consumos
        Next iv

        ' modifica la matriz para todas las condiciones de contorno
        wtsum = 0

        ' Boundary rows are handled after all links. cvcse zeroes the row and column of a
        ' fixed-head node and moves their known terms into rhs, so it must see every coupling; a
        ' link term added afterwards would bring a coupling back.
        For row = 1 To cnudo
            lookc = invp(row)
            ndiag = ijoe(row)

            Select Case tnudo(row)
                ' The node's head is fixed at ee(ndiag + 1).
                Case 7
                    vol = ee(ndiag + 1)
                    cvcse(cnudo, lookc, vol, xenv, senv, sdiag, rhs)

                ' The head is fixed at the node's zn plus the offset ee(ndiag + 5).
                Case 8, 9, 11, 12, 35
                    ' Tanque a presión constante: terminos fijos de la ecuacion de nudo
                    vol = ee(ndiag + 5) + zn(row)
                    cvcse(cnudo, lookc, vol, xenv, senv, sdiag, rhs)

                ' The fixed head is ee(ndiag + 37) plus the quadratic fitted in ahcp, evaluated at
                ' x = ee(ndiag + 36). ahcp lowered the quadratic coefficient by ee(+35)/ee(+36)²,
                ' so this sum equals the fitted value at that x minus ee(ndiag + 35).
                Case 13 To 24
                    DiferenciaAlturas = ee(ndiag + 36)
                    AporteAlturas = ee(ndiag + 48) * DiferenciaAlturas ^ 2 + _
                                    ee(ndiag + 49) * DiferenciaAlturas + _
                                    ee(ndiag + 50)

                    vol = ee(ndiag + 37) + AporteAlturas

                    cvcse(cnudo, lookc, vol, xenv, senv, sdiag, rhs)

                ' A fixed draw equal to ee(ndiag + 1)·ee(ndiag + 14) is taken from the node's
                ' right-hand side.
                Case 25, 26
                    ' Válvulas de globo
                    rhs(lookc) = rhs(lookc) - ee(ndiag + 1) * ee(ndiag + 14)

                Case 34
                    ' Válvula restitutiva
                    rhs(lookc) = rhs(lookc) - ee(ndiag + 1)

                ' A known inflow is added to the node. wtsum counts these nodes, so the
                ' source-head pass below runs only when at least one exists.
                Case 36, 37
                    ' PuntoExternoDemandado de caudal
                    rhs(lookc) = rhs(lookc) + ee(ndiag + 1)
                    wtsum = wtsum + 1
            End Select
        Next row

        ' a la ecuacion de cada nudo de UnDemandadoFuentePiezom se añade la 
        ' condicion de contorno que consiste en que entra un caudal desde la fuente
        ' a dicho nudo que es función de la alt. piez. en el mismo
        If wtsum <> 0 Then
            For row = 1 To cnudo
                ' solo los nudos de tipo 36 o 37
                If tnudo(row) < 36 Or tnudo(row) > 37 Then
                    Continue For
                End If
                ndiag = ijoe(row)
                ' ee(ndiag + 4) holds another node's number, and 0 means there is none. That
                ' node's head is fixed at its zn plus ee(ndiag + 5), and invp converts its number
                ' to a solver row before pinning.
                nfuente = CShort(ee(ndiag + 4))
                If nfuente <> 0 Then
                    lookc = invp(nfuente)
                    vol = zn(nfuente) + ee(ndiag + 5)
                    cvcse(cnudo, lookc, vol, xenv, senv, sdiag, rhs)
                End If
            Next row

        End If

        ' esfct overwrites sdiag and senv with the Cholesky factor. On a non-positive pivot it
        ' sets iflag to that solver row, and the routine stops before writing any head.
        esfct(cnudo, xenv, senv, sdiag, iflag) ' factoriza la matriz
        If iflag <> 0 Then Exit Sub
        ' Forward and then backward substitution leave the solution in rhs in solver order. permv
        ' then reorders it by node number, using sdiag as scratch space, which works because the
        ' factor is not read again afterwards.
        elslv(cnudo, xenv, senv, sdiag, rhs) ' avanza-sustituye
        euslv(cnudo, xenv, senv, sdiag, rhs)
        permv(cnudo, sdiag, perm, rhs)

        ' iend is reused here simply as a node counter.
        For iend = 1 To cnudo
            h1(iend) = rhs(iend)
        Next
        ' Turns the new heads into link flows in qo; this may also switch valve states that ahps
        ' reads later.
        GastosEnTramos()

    End Sub

    ''' <summary>
    ''' Prepares everything the solvers need before any matrix is built. It first turns pipe and
    ''' valve data into one coefficient per link in k, chosen by link type and by formula. It then
    ''' builds node adjacency lists, checks connectivity with RedConexa and, for a connected
    ''' network, computes a reverse Cuthill–McKee ordering into perm and its inverse invp. From that
    ''' ordering it derives the envelope index xenv and size envsze. Finally it precomputes
    ''' coefficients for several node types and stores them back into ee.
    ''' </summary>
    Public Sub ahcp(ByVal cnudo As Integer, ByVal ctramo As Integer, ByRef envsze As Integer, _
             ByVal nudos(,) As Integer, ByVal indice() As Integer, ByVal cc() As Single, _
             ByVal dia() As Single, ByVal TTRAMO() As Integer, ByVal longi() As Single, _
             ByVal tnudo() As Integer, ByVal ee() As Single, ByVal ijoe() As Integer, _
             ByVal k() As Single, ByVal invp() As Integer, ByVal perm() As Integer, _
             ByVal xenv() As Integer, ByVal formula As String)

        Dim AcumuladoX, AcumuladoX2, AcumuladoX3, AcumuladoX4, AcumuladoY, AcumuladoXY, AcumuladoX2Y As Double
        Dim s8, ra, rb, rk As Double
        Dim maxlev As Integer
        Dim rugos, roc, diam, fric, Reynolds, xchezy, re, rz As Single
        Dim NodoRef As Integer
        Dim indptr(cnudo + 1) As Integer
        Dim nbrs(2 * ctramo + 1) As Integer
        Dim laux2(10) As Single
        Dim laux3(10) As Single
        Dim Flag As Short
        Dim isub, iper2, ListoTramAsig As Short
        Dim iv, itot, indk, iasig, kasig, jcol, inodo, ipunto, ip As Integer
        Dim NodoIni, NodoFin, caux, cAux2 As Integer
        Dim num, root, nlvl, lvlend, ccsize, lbegin, lvsize, node, jstrt, jstop, nbr As Integer
        Dim ilev, jn, mindeg, degree, nunlvl, nunlvl2, deg, lnbr, fnbr, kpos, ll, temp, lmitad As Integer
        Dim nrecf, minfsub, natf, nrecn, indi As Integer

        ' isub selects the pipe-data entry (cc and dia) for the link. For type 7 links, indice
        ' holds a node number instead, read below as NodoRef.
        For iv = 1 To ctramo
            isub = CShort(indice(iv))
            rugos = cc(isub)
            diam = dia(isub)

            Select Case TTRAMO(iv)

                Case 0

                    Select Case formula

                        ' The solvers use exponent p = 1.852 for this formula, with flow =
                        ' k·|Δh|^(1/p). Since 1/1.852 ≈ 0.54, the length exponent here matches
                        ' that law; the diameter is scaled by 1000 before raising it to 2.63.
                        Case "H"
                            ' calcula las resist. 
                            k(iv) = 3.5834E-06 * rugos / longi(iv) ^ 0.54 * _
                                    (diam * 1000) ^ 2.63 / 1000

                        ' With p = 2 in the solvers, flow = k·√|Δh|, so the length enters under a
                        ' square root.
                        Case "M"
                            k(iv) = diam ^ (8 / 3) / (3.208355 * rugos * Math.Sqrt(longi(iv)))

                        ' The friction factor here is evaluated at a fixed Reynolds number diam /
                        ' 1e-6, using KK = 1. ahps and GastosEnTramos recompute the friction from
                        ' the actual flow, so this k only serves as the first flow estimate each
                        ' time. With k = √(12.10266·D⁵/(f·L)), the flow is k·√Δh.
                        Case "D"
                            Const KK As Single = 1
                            Const VISCOSIDAD20 As Double = 0.000001 ' m2/seg
                            Reynolds = KK * diam / VISCOSIDAD20

                            fric = 0.25 / (Math.Log10(rugos / (3700 * diam) + 5.74 / Reynolds ^ 0.9)) ^ 2

                            k(iv) = Math.Sqrt(12.10266 * diam ^ 5 / (fric * longi(iv)))
                    End Select

                ' longi is reset to 0, which the solvers read as open. k = 1/√roc is built from
                ' the link's cc entry and diameter, giving flow = k·√Δh.
                Case 2
                    ' Válvula de compuerta o mariposa
                    longi(iv) = 0
                    roc = rugos / (19.62 * (0.7854 * diam ^ 2) ^ 2)
                    k(iv) = 1 / Math.Sqrt(roc)

                ' Type 3 links get k = 0; ahps skips them entirely when assembling its matrix.
                Case 3
                    k(iv) = 0

                ' No k is set for this type; its flow comes from the curve coefficients in ee
                ' instead.
                Case 4
                    ' Valvula reguladora de presión

                Case 7
                    ' Si se establece como Valvula de resistencia cinetica
                    k(iv) = 0

                    ' For type 7 links, indice holds a reference node. A flood fill over the links
                    ' starts from that node and runs until it crosses a link that touches one of
                    ' this link's end nodes. The sign of indice is then set to −1 if the first end
                    ' node was reached and +1 if the second was; when one crossing link touches
                    ' both, the second test wins. The flow routines use this sign to orient their
                    ' correction of k.
                    NodoRef = indice(iv)

                    caux = nudos(iv, 1)
                    cAux2 = nudos(iv, 2)
                    ListoTramAsig = 0
                    ' invp is free scratch space at this point, because every path below rewrites
                    ' it completely with the ordering. Here 1 means unmarked and −1 marked.
                    For iper2 = 1 To cnudo
                        invp(iper2) = 1
                    Next

                    For iasig = 1 To ctramo
                        NodoIni = nudos(iasig, 1)
                        NodoFin = nudos(iasig, 2)

                        ' Only the reference node itself starts out marked.
                        If NodoIni = NodoRef Then invp(NodoIni) = -1
                        If NodoFin = NodoRef Then invp(NodoFin) = -1
                    Next

                    ' Each pass marks the unmarked end of every link that has exactly one marked
                    ' end, which is when the product of the two markers is negative. The loop
                    ' repeats until a crossing link touches caux or cAux2.
                    Do
                        For iasig = 1 To ctramo
                            NodoIni = nudos(iasig, 1)
                            NodoFin = nudos(iasig, 2)

                            If invp(NodoIni) * invp(NodoFin) < 0 Then
                                If (NodoIni = caux) Or (NodoFin = caux) Then ListoTramAsig = -1
                                If (NodoIni = cAux2) Or (NodoFin = cAux2) Then ListoTramAsig = 1
                                If invp(NodoIni) < 0 Then
                                    invp(NodoFin) = -1
                                Else
                                    invp(NodoIni) = -1
                                End If
                            End If
                        Next
                    Loop While ListoTramAsig = 0
                    indice(iv) = indice(iv) * ListoTramAsig

                    ' Deshacer direcciones tramos
                    For kasig = 1 To ctramo
                        ' Negative node numbers in nudos are made positive, because the adjacency
                        ' lists and the solvers use these numbers directly as array indices.
                        For jcol = 1 To 2
                            nudos(kasig, jcol) = Math.Abs(nudos(kasig, jcol))
                        Next
                    Next

                Case Else
                    ' calcula las resist. 
                    roc = rugos / (19.62 * (0.7854 * diam ^ 2) ^ 2)
                    k(iv) = 1 / Math.Sqrt(roc)
            End Select
        Next

        ' lista de adyacencia de los nudos
        itot = 0
        ' Builds compressed adjacency lists: the neighbours of node i are nbrs(indptr(i) ..
        ' indptr(i + 1) − 1). Each link adds its far end to the list of each of its two nodes, so
        ' nbrs needs 2·ctramo entries. Example: links 1–2 and 2–3 give indptr = 1, 2, 4, 5 and
        ' nbrs = 2, 1, 3, 2.
        indptr(1) = 1
        For indk = 1 To cnudo
            For iv = 1 To ctramo
                If nudos(iv, 1) = indk Then
                    itot = itot + 1
                    nbrs(itot) = nudos(iv, 2)
                ElseIf nudos(iv, 2) = indk Then
                    itot = itot + 1
                    nbrs(itot) = nudos(iv, 1)
                End If
            Next iv

            indptr(indk + 1) = itot + 1
        Next

        ' comprueba que la red es conexa
        RedConexa(nudos, cnudo, ctramo, Flag)

        ' When RedConexa finds an unreached node, message 8 is shown and the identity ordering is
        ' used, with perm and invp both mapping i to i. The envelope is still sized from that
        ' ordering below.
        If Flag <> 0 Then
            mensaje = 8
            pantalla3(mensaje, 0, envsze, 0, eps, DIFMAX, nudo(iflag))
            For indk = 1 To cnudo
                invp(indk) = indk
            Next
            For indk = 1 To cnudo
                perm(indk) = indk
            Next
        Else

            ' comenzar a ordenar
            For inodo = 1 To cnudo
                ' xenv serves as a marker during ordering: 1 means not yet placed and 0 means
                ' placed. It is overwritten with envelope pointers afterwards.
                xenv(inodo) = 1 ' en principio todos estan sin numerar
            Next

            num = 1
            ' RedConexa has confirmed that every node is reachable from node 1, so the first
            ' breadth-first search places all nodes. num then passes cnudo and the loop exits
            ' after a single root.
            For inodo = 1 To cnudo
                ' Buscar el siguiente nodo sin número
                If xenv(inodo) <> 0 Then
                    root = inodo
                    xenv(root) = 0
                    perm(num) = root

                    ' estructura de niveles desde la raíz
                    nlvl = 0
                    lvlend = 0
                    ccsize = 1
                    Do
                        lbegin = lvlend + 1
                        lvlend = ccsize
                        nlvl = nlvl + 1
                        invp(nlvl) = lbegin
                        For ilev = lbegin To lvlend
                            node = perm(num - 1 + ilev)
                            jstrt = indptr(node)
                            jstop = indptr(node + 1) - 1
                            If jstop >= jstrt Then
                                For jn = jstrt To jstop
                                    nbr = nbrs(jn)
                                    If xenv(nbr) <> 0 Then
                                        ccsize = ccsize + 1
                                        perm(num - 1 + ccsize) = nbr
                                        xenv(nbr) = 0
                                    End If
                                Next
                            End If
                        Next
                        lvsize = ccsize - lvlend
                    Loop While lvsize > 0
                    invp(nlvl + 1) = lvlend + 1

                    ' devuelve los nudos marcados como cero a 1
                    For ilev = 1 To ccsize
                        node = perm(ilev)
                        xenv(node) = 1
                    Next

                    ccsize = invp(nlvl + 1) - 1

                    ' busca un nudo pseudo-periférico
                    If Not (nlvl = 1 Or nlvl = ccsize) Then
                        Do
                            jstrt = invp(nlvl)
                            mindeg = ccsize
                            root = perm(jstrt)
                            ' When the last level has more than one node, its lowest-degree node
                            ' becomes the next candidate, and ties keep the first node found. With
                            ' all markers reset to 1, the degree counts every neighbour.
                            If ccsize <> jstrt Then
                                ' Encuentra el nudo de menor grado del último nivel
                                For jn = jstrt To ccsize
                                    node = perm(num - 1 + jn)
                                    degree = 0
                                    jstrt = indptr(node)
                                    jstop = indptr(node + 1) - 1
                                    For kpos = jstrt To jstop
                                        nbr = nbrs(kpos)
                                        If xenv(nbr) > 0 Then degree = degree + 1
                                    Next
                                    If degree < mindeg Then
                                        root = node
                                        mindeg = degree
                                    End If
                                Next
                            End If

                            ' nunlvl keeps the old depth so that the rebuilt structure can be
                            ' compared with it.
                            nunlvl = nlvl
                            xenv(root) = 0
                            perm(num) = root
                            nlvl = 0
                            lvlend = 0
                            ccsize = 1
                            Do
                                lbegin = lvlend + 1
                                lvlend = ccsize
                                nlvl = nlvl + 1
                                invp(nlvl) = lbegin
                                For ilev = lbegin To lvlend
                                    node = perm(num - 1 + ilev)
                                    jstrt = indptr(node)
                                    jstop = indptr(node + 1) - 1
                                    If jstop >= jstrt Then
                                        For jn = jstrt To jstop
                                            nbr = nbrs(jn)
                                            If xenv(nbr) <> 0 Then
                                                ccsize = ccsize + 1
                                                perm(num - 1 + ccsize) = nbr
                                                xenv(nbr) = 0
                                            End If
                                        Next
                                    End If
                                Next
                                lvsize = ccsize - lvlend
                            Loop While lvsize > 0
                            invp(nlvl + 1) = lvlend + 1

                            For ilev = 1 To ccsize
                                node = perm(ilev)
                                xenv(node) = 1
                            Next

                            nunlvl2 = nlvl
                            ' Stops when the new root does not give more levels. Otherwise the
                            ' loop continues while the depth can still grow, that is, while there
                            ' are fewer levels than nodes.
                            If nunlvl2 <= nunlvl Then Exit Do
                            nlvl = nunlvl2
                        Loop While nlvl < ccsize
                    End If

                    ' numeración desde la raíz encontrada
                    perm(num) = root
                    ' A negative indptr marks a node already queued in this breadth-first pass.
                    ' Its magnitude still gives the list start, and the loop after this pass
                    ' restores the sign.
                    indptr(root) = -indptr(root)
                    lvlend = 0
                    ccsize = 1
                    ' This breadth-first pass only records each node's degree in invp(node),
                    ' counting the neighbours that xenv still marks as unplaced.
                    Do
                        lbegin = lvlend + 1
                        lvlend = ccsize
                        For ilev = lbegin To lvlend
                            node = perm(num - 1 + ilev)
                            jstrt = -indptr(node)
                            ' Abs is needed because the next node's pointer may already have been
                            ' negated by this pass.
                            jstop = Math.Abs(indptr(node + 1)) - 1
                            deg = 0
                            If jstop >= jstrt Then
                                For jn = jstrt To jstop
                                    nbr = nbrs(jn)
                                    If xenv(nbr) <> 0 Then
                                        deg = deg + 1
                                        ' A neighbour that is already queued still counts toward
                                        ' the degree but is not queued a second time.
                                        If indptr(nbr) < 0 Then Continue For
                                        indptr(nbr) = -indptr(nbr)
                                        ccsize = ccsize + 1
                                        perm(ccsize) = nbr
                                    End If
                                Next
                            End If
                            invp(node) = deg
                        Next
                        lvsize = ccsize - lvlend
                    Loop While lvsize > 0

                    For ilev = 1 To ccsize
                        node = perm(num - 1 + ilev)
                        indptr(node) = -indptr(node)
                    Next

                    ' Cuthill–McKee numbering: starting from root, the unplaced neighbours of each
                    ' placed node are appended after lnbr. That group is then sorted by the
                    ' degrees in invp, so lower-degree neighbours get lower numbers.
                    xenv(root) = 0
                    If ccsize > 1 Then
                        lvlend = 0
                        lnbr = 1
                        Do
                            lbegin = lvlend + 1
                            lvlend = lnbr
                            For ilev = lbegin To lvlend
                                node = perm(ilev)
                                jstrt = indptr(node)
                                jstop = indptr(node + 1) - 1
                                fnbr = lnbr + 1
                                For jn = jstrt To jstop
                                    nbr = nbrs(jn)
                                    If xenv(nbr) <> 0 Then
                                        lnbr = lnbr + 1
                                        xenv(nbr) = 0
                                        perm(lnbr) = nbr
                                    End If
                                Next
                                ' ordena los vecinos por grado creciente
                                If fnbr < lnbr Then
                                    kpos = fnbr
                                    Do
                                        ll = kpos
                                        kpos = kpos + 1
                                        nbr = perm(kpos)
                                        Do
                                            If ll < fnbr Then Exit Do
                                            temp = perm(ll)
                                            If invp(temp) <= invp(nbr) Then Exit Do
                                            perm(ll + 1) = temp
                                            ll = ll - 1
                                        Loop
                                        perm(ll + 1) = nbr
                                    Loop While kpos < lnbr
                                End If
                            Next
                        Loop While lnbr > lvlend

                        ' invierte el orden (Cuthill-McKee inverso)
                        lmitad = ccsize \ 2
                        ll = ccsize
                        For ip = 1 To lmitad
                            temp = perm(ll)
                            perm(ll) = perm(ip)
                            perm(ip) = temp
                            ll = ll - 1
                        Next
                    End If

                    num = num + ccsize
                    If num > cnudo Then Exit For
                End If
            Next inodo

            ' invp becomes the inverse of perm, so invp(node) is the node's row in the reordered
            ' system; this replaces all the scratch values it held.
            For indk = 1 To cnudo
                invp(perm(indk)) = indk
            Next
        End If

        ' calcula el tamaño del envelope
        maxlev = 0
        ' Envelope layout: row i (in solver order) stores the columns from its lowest-numbered
        ' earlier neighbour up to i − 1, contiguously in senv starting at xenv(i). envsze runs as
        ' the next free index, so xenv(cnudo + 1) is one past the last entry and envsze − 1 is the
        ' total count. Example: a row at position 4 whose neighbours sit at positions 2 and 6 gets
        ' columns 2 and 3, so xenv(5) = xenv(4) + 2.
        envsze = 1
        For inodo = 1 To cnudo
            xenv(inodo) = envsze
            nrecf = perm(inodo)
            jstrt = indptr(nrecf)
            jstop = indptr(nrecf + 1) - 1
            If jstop >= jstrt Then
                ' Only earlier neighbours widen the row. minfsub starts at inodo, so neighbours
                ' placed later leave the width at zero.
                minfsub = inodo
                For jn = jstrt To jstop
                    natf = nbrs(jn)
                    natf = invp(natf)
                    If natf < minfsub Then minfsub = natf
                Next

                nrecn = inodo - minfsub
                envsze = envsze + nrecn
                If maxlev < nrecn Then maxlev = nrecn
            End If
        Next

        xenv(cnudo + 1) = envsze
        envsze = envsze - 1

        ' Per-node precomputation for the curve and outlet node types. indi is the node's base
        ' offset into ee.
        For inodo = 1 To cnudo
            indi = ijoe(inodo)
            Select Case tnudo(inodo)

                ' Stores c = ee(+6)/√ee(+5) in ee(+11), so that the outflow c·√(h − zn) used by
                ' ahps equals ee(+6) when h − zn = ee(+5). Example: ee(+6) = 0.02 and ee(+5) = 4
                ' give c = 0.01, and a head 9 above zn then gives 0.03.
                Case 8, 9, 11, 12, 35
                    ' DifCot, Lámina a presión, Lámina libre calculada con Torricelli 
                    ee(indi + 11) = ee(indi + 6) / Math.Sqrt(ee(indi + 5))

                ' Curve points are read with x values from ee(indi + 5 ..) scaled by ee(indi + 1),
                ' and y values from the entries ten positions further on. laux2 and laux3 hold
                ' indices 1 to 10, so the point count in ee(indi + 4) must not exceed 10.
                Case 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 32
                    ' Valores necesarios para precisar en cada iteracion el 
                    ' consumo para nudos UnDemandadoFuentePiezom
                    iper2 = CShort(ee(indi + 4)) ' Número de puntos

                    xchezy = ee(indi + 1)

                    For ipunto = 5 To iper2 + 4
                        laux2(ipunto - 4) = xchezy * ee(indi + ipunto)
                        laux3(ipunto - 4) = ee(indi + ipunto + 10)
                    Next

                    ' ajuste de la curva por un polinomio de segundo grado
                    AcumuladoX = 0
                    AcumuladoX2 = 0
                    AcumuladoX3 = 0
                    AcumuladoX4 = 0
                    AcumuladoY = 0
                    AcumuladoXY = 0
                    AcumuladoX2Y = 0

                    ' The sums run over the points, with x from laux2 and y from laux3.
                    For ipunto = 1 To iper2
                        AcumuladoX = AcumuladoX + laux2(ipunto)
                        AcumuladoX2 = AcumuladoX2 + laux2(ipunto) ^ 2
                        AcumuladoX3 = AcumuladoX3 + laux2(ipunto) ^ 3
                        AcumuladoX4 = AcumuladoX4 + laux2(ipunto) ^ 4
                        AcumuladoY = AcumuladoY + laux3(ipunto)
                        AcumuladoXY = AcumuladoXY + laux2(ipunto) * laux3(ipunto)
                        AcumuladoX2Y = AcumuladoX2Y + laux3(ipunto) * laux2(ipunto) ^ 2
                    Next ipunto

                    ' s8 is the determinant of the normal matrix [[n, Σx, Σx²], [Σx, Σx², Σx³],
                    ' [Σx², Σx³, Σx⁴]]. It is zero when fewer than three distinct x values are
                    ' given, and the divisions below then give infinite or NaN values.
                    s8 = iper2 * AcumuladoX2 * AcumuladoX4 + 2.0 * AcumuladoX * AcumuladoX2 * AcumuladoX3 - _
                         AcumuladoX2 ^ 3 - iper2 * AcumuladoX3 ^ 2 - AcumuladoX4 * AcumuladoX ^ 2

                    ' ra is the determinant with the first column replaced by (Σy, Σxy, Σx²y),
                    ' which gives the constant term. rb and rk replace the second and third
                    ' columns to give the linear and quadratic terms.
                    ra = AcumuladoY * AcumuladoX2 * AcumuladoX4 + AcumuladoXY * AcumuladoX3 * AcumuladoX2 + _
                         AcumuladoX2Y * AcumuladoX * AcumuladoX3 - AcumuladoX2Y * AcumuladoX2 ^ 2 - _
                         AcumuladoY * AcumuladoX3 ^ 2 - AcumuladoX * AcumuladoX4 * AcumuladoXY
                    ra = ra / s8

                    rb = iper2 * AcumuladoXY * AcumuladoX4 + _
                         AcumuladoX * AcumuladoX2Y * AcumuladoX2 + AcumuladoX2 * AcumuladoY * AcumuladoX3 - _
                         AcumuladoXY * AcumuladoX2 ^ 2 - _
                         iper2 * AcumuladoX3 * AcumuladoX2Y - AcumuladoX * AcumuladoX4 * AcumuladoY
                    rb = rb / s8

                    rk = iper2 * AcumuladoX2 * AcumuladoX2Y + _
                         AcumuladoX * AcumuladoX3 * AcumuladoY + AcumuladoX2 * AcumuladoX * AcumuladoXY - _
                         AcumuladoY * AcumuladoX2 ^ 2 - _
                         AcumuladoXY * AcumuladoX3 * iper2 - AcumuladoX2Y * AcumuladoX ^ 2
                    rk = rk / s8

                    ' Lowering the quadratic coefficient by ee(+35)/ee(+36)² lowers the curve by
                    ' exactly ee(+35) at x = ee(+36) and leaves it unchanged at x = 0. ahai
                    ' evaluates the curve at that x.
                    ee(indi + 48) = CSng(rk - (ee(indi + 35) / ee(indi + 36) ^ 2)) ' Resta la altura en sentido invertido
                    ee(indi + 49) = CSng(rb)
                    ee(indi + 50) = CSng(ra)

                ' rz, built from ee(+2), ee(+14) and ee(+13), selects a value re from a
                ' piecewise-linear table, which is stored in ee(indi + 7). The pieces join
                ' continuously (for example −0.182 at 150 from both sides), and Select Case takes
                ' the first matching range, so a boundary value such as 110 uses the lower piece.
                ' Example: rz = 130 gives −0.319 + 0.137·20/40 = −0.2505. Values above 680 or
                ' below 0 give 0.336.
                Case 25, 26   ' Las válvulas de globo
                    rz = 3.65 * ee(indi + 2) * Math.Sqrt(ee(indi + 14)) / ee(indi + 13) ^ 0.75

                    Select Case rz

                        Case 0 To 110
                            re = -0.319

                        Case 110 To 150
                            re = -0.319 + 0.137 * (rz - 110) / (150 - 110)

                        Case 150 To 190
                            re = -0.182 + 0.062 * (rz - 150) / (190 - 150)

                        Case 190 To 212
                            re = -0.12 + 0.053 * (rz - 190) / (212 - 190)

                        Case 212 To 245
                            re = -0.067 + 0.032 * (rz - 212) / (245 - 212)

                        Case 245 To 290
                            re = -0.035 + 0.035 * (rz - 245) / (290 - 245)

                        Case 290 To 340
                            re = 0.112 * (rz - 290) / (340 - 290)

                        Case 340 To 375
                            re = 0.112 + 0.145 * (rz - 340) / (375 - 340)

                        Case 375 To 390
                            re = 0.257 + 0.001 * (rz - 375) / (390 - 375)

                        Case 390 To 680
                            re = 0.258 + 0.078 * (rz - 390) / (680 - 390)

                        Case Else
                            re = 0.336
                    End Select

                    ee(indi + 7) = re

                    ' Almacena el caudal característico (constante de proporcionalidad) segun grado de apertura
                    ee(indi + 12) = CSng(ee(indi + 9) / ee(indi + 10) ^ 2)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Refines the heads in h1 by Newton-style steps and records one table row per step, inside an
    ''' outer loop that restarts whenever a valve or outlet changes state. Each step rebuilds the
    ''' derivatives of link flows with respect to heads in envelope form, with the flow imbalance in
    ''' rhs, and adds node boundary terms. It then factors and solves for head corrections and adds
    ''' them to h1. When the imbalance is small enough or maxiter is reached, link flows go into qo
    ''' and states are checked; any change sets cambio and the steps restart from the current heads
    ''' with a cleared table.
    ''' </summary>
    Public Sub ahps(ByVal cnudo As Integer, ByVal ctramo As Integer, ByVal envsze As Integer, _
                    ByVal maxiter As Short, ByVal eps As Single, ByVal ke17 As Single, _
                    ByVal nudos(,) As Integer, ByVal longi() As Single, _
                    ByVal QDISTR() As Single, ByVal TTRAMO() As Integer, ByVal indice() As Integer, _
                    ByVal k() As Single, ByVal zn() As Single, ByVal tnudo() As Integer, ByVal ee() As Single, _
                    ByVal ijoe() As Integer, ByVal h1() As Double, ByVal invp() As Integer, _
                    ByVal perm() As Integer, ByVal xenv() As Integer, ByVal qo() As Single, _
                    ByVal rhs() As Single, ByVal cc() As Single, ByVal dia() As Single, _
                    ByVal formula As String, ByVal reajuste As Boolean, ByVal ket7 As Single)

        Dim r, p, coco, ra, diferencia, qdis As Single
        Dim ip As Integer
        Dim a, b As Single
        Dim valemi As Integer
        Dim relax, refh, diam, rugos As Single
        Dim dq As Double
        Dim ncor2 As Single
        Dim sdiag(cnudo) As Single
        Dim discr, rhsmax As Single
        Dim senv(envsze) As Single
        Dim fric, urhs, urhsmax, valsublk, hguess, xzn, delzn, zref As Single
        Dim iperm, lookc, lookr, ipiv, lookp, ka As Integer
        Dim isub As Integer
        Dim ivalve As Integer
        Dim maxitr As Short
        Dim neighbr, row, colum, kd, lkndep As Integer
        Dim dif As Single
        Dim dqdh As Double
        Dim lookpnr As Integer
        Dim nodoRet As Integer
        Dim dhq, qini, x, xm As Single
        Dim caudal As Double
        Dim Reynolds, d As Single
        Dim h2(ctramo) As Single
        Dim velocidad As Single
        Dim cambio As Short
        Dim Fila As DataRow
        Dim isave, iv, indj, itq As Integer

        ' dif is the largest allowed ratio between the largest and smallest link derivative in the
        ' safeguard below.
        dif = 1000
        maxitr = 0       'Numero de iteraciones

        Do
            ' The table is cleared on every outer pass because maxitr restarts at 1 and the
            ' Итерация column rejects duplicate values.
            myDataTable.Clear()
            cambio = 0
            maxitr = 0

            Do Until maxitr >= maxiter ' Salir si se supera el número de iteraciones

                maxitr = maxitr + 1
                For iperm = 1 To envsze
                    senv(iperm) = 0
                Next iperm

                For iperm = 1 To cnudo
                    rhs(iperm) = 0
                    sdiag(iperm) = 0
                Next iperm

                ' h2 holds per-link additions to |dh/dQ| made by the safeguard; they start at zero
                ' on every step.
                For iperm = 1 To ctramo
                    h2(iperm) = 0
                Next iperm

                ' *********************************************************
                ' bucle para salvaguardarse frente a posibles resultados negativos
                '
                For isave = 1 To ctramo
                    urhsmax = 0
                    valsublk = 10000000000000.0
                    ' Bucle que localiza maximos y minimos de las resistencias para todos los tramos
                    For iperm = 1 To ctramo
                        Select Case TTRAMO(iperm)
                            Case 0, 1   'Resistencias debidas a Hazen-Williams y Manning
                                Select Case formula
                                    Case "H"
                                        p = 1.852
                                    Case "M"
                                        p = 2
                                    Case "D"
                                        p = 2
                                End Select

                                p = 2
                                ra = k(iperm)

                                row = nudos(iperm, 1)
                                colum = nudos(iperm, 2)
                                dq = h1(row) - h1(colum)
                                dqdh = ra * Math.Abs(dq + h2(iperm)) ^ (1 / p)
                                xm = ra * Math.Abs(dq) ^ (1 / p)

                                urhs = p / ra ^ p * xm ^ (p - 1) + h2(iperm)  ' urhs = derivada en modulo del caudal
                                If urhs > urhsmax Then
                                    urhsmax = urhs
                                    ipiv = iperm
                                End If

                                If urhs < valsublk Then
                                    valsublk = urhs
                                    ip = iperm
                                End If
                        End Select
                    Next iperm

                    If valsublk <> 0.0 Then
                        coco = urhsmax / valsublk

                        If coco > dif Then ' Si el cociente es mayor que un valor de referencia
                            ' Example with dif = 1000: urhsmax = 500000 and valsublk = 100 give a
                            ' ratio of 5000. Then h2 = 500000/990 − 100 ≈ 405.05, that link's
                            ' value becomes about 505.05, and the ratio drops to about 990.
                            h2(ip) = urhsmax / (0.99 * dif) - valsublk
                        End If
                    End If

                    ' corrige los tramos sin diferencia de altura
                    For iperm = 1 To ctramo
                        Select Case TTRAMO(iperm)
                            Case 0, 1
                                row = nudos(iperm, 1)
                                colum = nudos(iperm, 2)
                                dq = h1(row) - h1(colum)
                                ' A link with zero head difference has zero flow and therefore
                                ' zero derivative; giving it urhsmax/dif keeps its ratio at dif.
                                If dq = 0 Then
                                    h2(iperm) = urhsmax / dif
                                End If
                        End Select
                    Next iperm

                    ' coco keeps the ratio from this pass; once it is within dif, no further pass
                    ' is made.
                    If coco <= dif Then Exit For

                Next isave

                ' *********************************************************
                ' Bucle que calcula los elementos de la matriz dispersa

                For iv = 1 To ctramo

                    ' For each link, the derivative dQ/dh goes on both diagonal entries and,
                    ' negated, on the shared envelope entry at lookp (same position rule as in
                    ' ahai). rhs gets minus the link flow at the first node and plus that flow at
                    ' the second.
                    row = nudos(iv, 1)
                    colum = nudos(iv, 2)
                    lookc = invp(row)
                    lookr = invp(colum)

                    If lookc > lookr Then
                        ka = lookc
                        kd = lookr
                    Else
                        ka = lookr       ' Elige el mayor como ka
                        kd = lookc       ' Elige el menor como kd
                    End If

                    lookp = xenv(ka + 1) - (ka - kd)

                    dq = h1(row) - h1(colum)

                    Select Case TTRAMO(iv)
                        ' TIPO 0 - Resistencia segun la fórmula elegida
                        Case 0
                            Select Case formula
                                Case "H"
                                    ra = k(iv)
                                    p = 1.852
                                    qdis = 0
                                Case "M"
                                    ra = k(iv)
                                    p = 2
                                    qdis = 0
                                ' The friction factor is recomputed twice, first from a flow
                                ' estimate based on the stored k and then from the flow given by
                                ' the refreshed ra. At head differences of 1e-6 or less a flow of
                                ' 1e-6 is used instead; a zero Reynolds number would make the
                                ' 5.74/Re^0.9 term divide by zero.
                                Case "D"
                                    p = 2
                                    qdis = 0
                                    isub = indice(iv)
                                    rugos = cc(isub)
                                    diam = dia(isub)

                                    If Math.Abs(dq) > 0.000001 Then
                                        ' With p = 2 this equals k·√|dq|·sign(dq).
                                        caudal = k(iv) * Math.Abs(dq) ^ (1 / p - 1) * dq ' aproximación
                                    Else
                                        caudal = 0.000001
                                    End If

                                    velocidad = Math.Abs(caudal / (0.7854 * diam ^ 2))
                                    Reynolds = velocidad * diam / 0.000001
                                    fric = 0.25 / (Math.Log10(rugos / (3700 * diam) + 5.74 / (Reynolds ^ 0.9))) ^ 2 ' Colebrook-White
                                    ra = Math.Sqrt(12.10266 * diam ^ 5 / (fric * longi(iv))) ' segun Darcy

                                    ' APROXIMACION DE NUEVO CON RUGOSIDAD DE DARCY
                                    p = 2
                                    If Math.Abs(dq) > 0.000001 Then
                                        caudal = ra * Math.Abs(dq) ^ (1 / p - 1) * dq
                                    Else
                                        caudal = 0.000001
                                    End If

                                    velocidad = Math.Abs(caudal / (0.7854 * diam ^ 2))
                                    Reynolds = velocidad * diam / 0.000001
                                    fric = 0.25 / (Math.Log10(rugos / (3700 * diam) + 5.74 / (Reynolds ^ 0.9))) ^ 2
                                    ra = Math.Sqrt(12.10266 * diam ^ 5 / (fric * longi(iv)))

                                    p = 2
                            End Select

                        Case 1   ' TIPO 1 - Tubo de sección constante segun MANNING
                            ra = k(iv)
                            p = 2
                            qdis = 0

                        ' Type 3 links add nothing to the matrix or to rhs.
                        Case 3
                            Continue For

                        Case 2   ' TIPO 2 
                            p = 2
                            qdis = 0
                            If longi(iv) = 0 Then ra = k(iv) Else ra = 0

                        ' The flow is the larger root of Q² + a·Q + b = 0, written 0.5·a·(−1 + d)
                        ' with d = √(1 − 4b/a²); negating d when a is negative keeps it the larger
                        ' root. r = −1/(ee(+48)·|a|·d) is dQ/dΔh for that root and is stamped like
                        ' a conductance, while x is the flow itself. A non-positive discriminant
                        ' is replaced by its absolute value. Because this case stamps its own
                        ' terms, it skips the common stamping below.
                        Case 4
                            ' TIPO 4 - Valvula Reductora de Presion          
                            lkndep = ijoe(row)
                            qdis = 0

                            ' coeficientes de la curva caracteristica de la válvula
                            a = ee(lkndep + 49) / ee(lkndep + 48)
                            b = (ee(lkndep + 50) + h1(row) - h1(colum)) / ee(lkndep + 48)

                            discr = 1 - 4 * b / a ^ 2
                            If discr <= 0 Then
                                discr = -discr
                                b = -b
                            End If

                            d = Math.Sqrt(discr)

                            r = -1 / (ee(lkndep + 48) * a * d)

                            If a < 0 Then
                                r = -r
                                d = -d
                            End If

                            x = 0.5 * a * (-1 + d)
                            sdiag(lookc) = sdiag(lookc) + r
                            sdiag(lookr) = sdiag(lookr) + r
                            senv(lookp) = senv(lookp) - r
                            rhs(lookc) = rhs(lookc) - x
                            rhs(lookr) = rhs(lookr) + x
                            Continue For

                        ' k is used as a square-root-law coefficient. A k of zero, which the flow
                        ' stage sets when the valve closes, removes the link from the matrix.
                        Case 5, 6
                            p = 2
                            ra = k(iv)
                            qdis = 0

                        ' Linear link with flow (Δh − k)·ket7. dqdh = ket7 with p = 1 puts ket7 on
                        ' the diagonal, and the rhs terms −ket7·dq + k·ket7 equal minus that flow
                        ' at the first node.
                        Case 7
                            ' Valvula de resistencia cinética
                            qdis = k(iv)
                            p = 1
                            dqdh = ket7
                            GoTo Goven

                        ' Every other type uses k with exponent 1.852.
                        Case Else
                            ra = k(iv)
                            p = 1.852
                            qdis = 0
                    End Select

                    ' calcula la derivada del caudal respecto de la altura
                    caudal = ra * Math.Abs(dq) ^ (1 / p)
                    urhs = p / ra ^ p * caudal ^ (p - 1) + h2(iv)  ' urhs = derivada en modulo del caudal
                    If ra = 0 Then dqdh = 0 Else dqdh = p / urhs

Goven:
                    sdiag(lookc) = sdiag(lookc) + dqdh / p
                    sdiag(lookr) = sdiag(lookr) + dqdh / p
                    senv(lookp) = senv(lookp) - dqdh / p
                    rhs(lookc) = rhs(lookc) - dqdh * dq + qdis * ket7
                    rhs(lookr) = rhs(lookr) + dqdh * dq - qdis * ket7
                Next iv

                ' condiciones de contorno en los nudos
                valemi = 0

                ' Node terms. The unknowns are head corrections, so cvcse with a value of 0 keeps
                ' a node's head where it is. Flows that depend on a node's own head add their
                ' derivative to its diagonal and their value to its rhs.
                For iperm = 1 To cnudo

                    ' neighbr is this node's solver row; every term for the node is written there.
                    neighbr = invp(iperm)
                    lkndep = ijoe(iperm)

                    Select Case tnudo(iperm)

                        ' Fixed-head node: its correction is pinned to zero.
                        Case 7
                            hguess = 0
                            cvcse(cnudo, neighbr, hguess, xenv, senv, sdiag, rhs)

                        ' Outflow is c·√(h − zn), with c = ee(+11) from ahcp, and its derivative
                        ' is c/(2·√(h − zn)). When the head is at or below zn there is no outflow,
                        ' and only 0.004 is added to the diagonal.
                        Case 8, 9, 11, 12
                            ' Tanque a presión constante
                            dhq = h1(iperm) - zn(iperm)
                            If dhq > 0 Then
                                r = Math.Sqrt(dhq)
                            Else
                                row = invp(iperm)
                                sdiag(row) = sdiag(row) + 0.004
                                Continue For
                            End If

                            rhs(neighbr) = rhs(neighbr) - ee(lkndep + 11) * r
                            sdiag(neighbr) = sdiag(neighbr) + ee(lkndep + 11) / (2 * r)

                        ' Uses the same larger-root formula as link type 4, but b is built from
                        ' ee(+37) − h1, so the node's head enters with the opposite sign. r is the
                        ' derivative and is subtracted from the diagonal, and x is the flow added
                        ' to rhs.
                        Case 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24
                            a = ee(lkndep + 49) / ee(lkndep + 48)
                            b = (ee(lkndep + 50) + ee(lkndep + 37) - h1(iperm)) / ee(lkndep + 48)

                            discr = 1 - 4 * b / a ^ 2
                            If discr <= 0 Then
                                discr = -discr
                                b = -b
                            End If

                            r = 1 / (ee(lkndep + 48) * a * Math.Sqrt(discr))
                            If a < 0 Then
                                r = -r
                            End If

                            sdiag(neighbr) = sdiag(neighbr) - r

                            r = Math.Sqrt(1 - 4 * b / a ^ 2)
                            If a < 0 Then
                                r = -r
                            End If

                            x = 0.5 * a * (-1 + r)

                            rhs(neighbr) = rhs(neighbr) + x

                        ' a and b are divided by r before the root is taken. When the discriminant
                        ' is not positive, the node is pinned through cvcse to the value ee(+11)
                        ' and the rest of the case is skipped.
                        Case 25, 26
                            ' Válvula de globo
                            r = 1 + ((1 - ee(lkndep + 7)) * ee(lkndep + 1) * ee(lkndep + 14)) ^ 2 * ee(lkndep + 12) / ee(lkndep + 13)
                            a = -2 * ee(lkndep + 1) * ee(lkndep + 7) * ee(lkndep + 14)
                            b = (ee(lkndep + 1) * ee(lkndep + 7) * ee(lkndep + 14)) ^ 2 - _
                                ((1 - ee(lkndep + 7)) * ee(lkndep + 1) * ee(lkndep + 14)) ^ 2 / ee(lkndep + 13) * (h1(iperm) - ee(lkndep + 11))
                            a = a / r
                            b = b / r
                            discr = 1 - 4 * b / a ^ 2
                            If discr > 0 Then
                            Else
                                hguess = ee(lkndep + 11)
                                cvcse(cnudo, neighbr, hguess, xenv, senv, sdiag, rhs)
                                Continue For
                            End If
                            r = ((1 - ee(lkndep + 7)) * ee(lkndep + 14)) ^ 2 / (ee(lkndep + 13) * a * Math.Sqrt(discr))
                            If a < 0 Then r = -r
                            sdiag(neighbr) = sdiag(neighbr) + r

                            r = Math.Sqrt(1 - 4 * b / a ^ 2)
                            If a < 0 Then r = -r

                            x = 0.5 * a * (-1 + r)
                            rhs(neighbr) = rhs(neighbr) - x

                        Case 34
                            ' Válvula restitutiva
                            rhs(neighbr) = rhs(neighbr) - ee(lkndep + 1)

                        ' ee(+1) is a state flag updated after each inner loop. At 1 the node
                        ' draws the fixed ee(+6); at 0 it behaves like the square-root outlets
                        ' above.
                        Case 35
                            If ee(lkndep + 1) = 1 Then
                                rhs(neighbr) = rhs(neighbr) - ee(lkndep + 6)
                                Continue For
                            End If

                            ' Tanque a presión constante
                            dhq = h1(iperm) - zn(iperm)
                            If dhq > 0 Then
                                r = Math.Sqrt(dhq)
                            Else
                                row = invp(iperm)
                                sdiag(row) = sdiag(row) + 0.004
                                Continue For
                            End If

                            rhs(neighbr) = rhs(neighbr) - ee(lkndep + 11) * r
                            sdiag(neighbr) = sdiag(neighbr) + ee(lkndep + 11) / (2 * r)

                        ' A known inflow; valemi counts these nodes so that the pass below runs
                        ' only when at least one exists.
                        Case 36
                            rhs(neighbr) = rhs(neighbr) + ee(lkndep + 1)
                            valemi = valemi + 1

                        ' The correction is pinned to zn(src) + ee(+5) − h1(src), where src =
                        ' ee(+4) is another node's number.
                        Case 37
                            ' Persiana exterior dependiente
                            lookpnr = CInt(ee(lkndep + 4))
                            hguess = -(h1(lookpnr) - zn(lookpnr) - ee(lkndep + 5))
                            cvcse(cnudo, neighbr, hguess, xenv, senv, sdiag, rhs)
                    End Select

                Next iperm

                ' Ajustar los niveles piezometricos en los Puntos Externos Demandados
                If Not (valemi = 0) Then
                    For iperm = 1 To cnudo
                        If tnudo(iperm) = 36 Then
                            lkndep = ijoe(iperm)
                            neighbr = CInt(ee(lkndep + 4))
                            If neighbr <> 0 Then
                                neighbr = invp(neighbr)
                                hguess = 0
                                cvcse(cnudo, neighbr, hguess, xenv, senv, sdiag, rhs)
                            End If
                        End If
                    Next iperm
                End If

                ' mayor desequilibrio de caudal en los nudos
                rhsmax = 0

                ' rhsmax is the largest flow imbalance before the solve, and it drives the
                ' convergence test. It is shown ×1000 in the second accuracy column.
                For iperm = 1 To cnudo
                    If Math.Abs(rhs(iperm)) > rhsmax Then
                        rhsmax = Math.Abs(rhs(iperm))
                        ivalve = iperm
                    End If
                Next

                ' A failure shows message 2 for the node at the failing solver row.
                esfct(cnudo, xenv, senv, sdiag, iflag) ' factoriza la matriz
                If iflag <> 0 Then
                    mensaje = 2
                    pantalla3(mensaje, 0, envsze, 0, eps, diferencia, nudo(perm(iflag)))
                End If

                elslv(cnudo, xenv, senv, sdiag, rhs) ' avanza sustituye
                euslv(cnudo, xenv, senv, sdiag, rhs)
                permv(cnudo, sdiag, perm, rhs)

                ' Actualización de los niveles piezometricos
                If maxitr < 20 Then
                    relax = 1 ' evita el desequilibrio inicial
                Else
                    relax = 0.7 ' Relaxation or acceleration parameter
                End If

                For iperm = 1 To cnudo
                    h1(iperm) = h1(iperm) + relax * rhs(iperm)
                Next iperm

                ' diferencia is the largest head correction of this step and is shown in the first
                ' accuracy column.
                diferencia = 0
                For iperm = 1 To cnudo
                    If Math.Abs(rhs(iperm)) > diferencia Then
                        diferencia = Math.Abs(rhs(iperm))
                    End If
                Next

                ' The field names must match the columns created in Form8_Load exactly.
                Fila = myDataTable.NewRow()
                Fila("Итерация") = maxitr
                Fila("Точност в напора H (м)") = diferencia
                Fila("Точност в сума дебит във възли (л/с)") = rhsmax * 1000.0
                myDataTable.Rows.Add(Fila)

                'Actualizar tabla
                DataGridView1.CurrentCell = DataGridView1(0, maxitr - 1)
                ' Selecting the newest row scrolls the grid to it, and Refresh repaints it while
                ' the loop keeps the form's thread busy.
                DataGridView1.Refresh()

                ' Este test determina si hay que hacer una iteracion más para lograr la convergencia
                If rhsmax < eps / 1000 Then Exit Do

            Loop

            ' From here on, rhs collects the sum of link flows at each node, by original node
            ' number.
            For iperm = 1 To cnudo
                rhs(iperm) = 0
            Next iperm

            cambio = 0

            ' caudales en cada tramo
            For indj = 1 To ctramo

                ' Computes each link's flow from the final heads. Types 2, 5, 6 and 7 may change
                ' their own data here and set cambio, which makes the outer loop run again.
                row = nudos(indj, 1)
                colum = nudos(indj, 2)
                dq = h1(row) - h1(colum)

                If QDISTR(indj) = 0 Then

                    Select Case TTRAMO(indj)
                        Case 0
                            Select Case formula
                                Case "H"
                                    ra = k(indj)
                                    p = 1.852
                                    qdis = 0
                                Case "M"
                                    ra = k(indj)
                                    p = 2
                                    qdis = 0
                                Case "D"
                                    p = 2
                                    qdis = 0
                                    isub = indice(indj)
                                    rugos = cc(isub)
                                    diam = dia(isub)

                                    If Math.Abs(dq) > 0.000001 Then
                                        caudal = k(indj) * Math.Abs(dq) ^ (1 / p - 1) * dq ' aproximación
                                    Else
                                        caudal = 0.000001
                                    End If

                                    velocidad = Math.Abs(caudal / (0.7854 * diam ^ 2))
                                    Reynolds = velocidad * diam / 0.000001
                                    fric = 0.25 / (Math.Log10(rugos / (3700 * diam) + 5.74 / (Reynolds ^ 0.9))) ^ 2 ' Colebrook-White
                                    ra = Math.Sqrt(12.10266 * diam ^ 5 / (fric * longi(indj))) ' segun Darcy

                                    ' APROXIMACION DE NUEVO CON RUGOSIDAD DE DARCY
                                    p = 2
                                    If Math.Abs(dq) > 0.000001 Then
                                        caudal = ra * Math.Abs(dq) ^ (1 / p - 1) * dq
                                    Else
                                        caudal = 0.000001
                                    End If

                                    velocidad = Math.Abs(caudal / (0.7854 * diam ^ 2))
                                    Reynolds = velocidad * diam / 0.000001
                                    fric = 0.25 / (Math.Log10(rugos / (3700 * diam) + 5.74 / (Reynolds ^ 0.9))) ^ 2
                                    ra = Math.Sqrt(12.10266 * diam ^ 5 / (fric * longi(indj)))

                                    p = 2
                            End Select

                        Case 1, 3 ' Tubo de sección constante segun MANNING
                            ra = k(indj)
                            p = 2

                        ' Check-valve behaviour with longi as the state: 0 is open and 1 closed.
                        ' An open valve with Δh ≤ 0 is closed, a closed one with Δh > 0 is
                        ' reopened, and either switch sets cambio.
                        Case 2
                            ' Válvula de compuerta o mariposa y valvulas de fondo
                            p = 2
                            If longi(indj) = 0 Then
                                If dq > 0 Then
                                    ra = k(indj)
                                Else
                                    ' Dispositivo anti-retorno
                                    ra = 0
                                    longi(indj) = 1.0
                                    cambio = 1
                                End If
                            Else
                                If dq <= 0 Then
                                    ra = 0
                                Else
                                    longi(indj) = 0
                                    cambio = 1
                                End If
                            End If

                        ' The flow is the larger root of the same quadratic as in the matrix
                        ' stage.
                        Case 4
                            ' Válvulas reductoras de presión
                            lkndep = ijoe(row)
                            a = ee(lkndep + 49) / ee(lkndep + 48)
                            b = (ee(lkndep + 50) + dq) / ee(lkndep + 48)

                            discr = 1 - 4 * b / a ^ 2
                            If discr <= 0 Then
                                discr = -discr
                                b = -b
                            End If

                            d = Math.Sqrt(discr)             ' raiz 

                            If a < 0 Then
                                r = -r
                                d = -d
                            End If

                            caudal = 0.5 * a * (-1 + d)                   'caudal permitido
                            GoTo AsignaCaudal

                        ' Valve with a target level of zn(colum) + longi at its downstream node.
                        ' It closes (k = 0) when the downstream head is not below the upstream
                        ' head. Otherwise, unless the downstream head is still below target and
                        ' indice is positive, k is rescaled so that the flow k·√Δh would pass at
                        ' Δh + refh, where refh is the downstream head's distance from the target.
                        ' indice is made negative to record this. Example: k = 0.01, Δh = 4 and
                        ' refh = 0.5 give a flow of 0.02 and a new k of 0.02/√4.5 ≈ 0.00943.
                        Case 5
                            ' Válvula de Exceso
                            p = 2
                            ra = k(indj)

                            If k(indj) = 0 Then
                                ra = 0
                            ElseIf h1(colum) >= h1(row) Then
                                ra = 0
                                k(indj) = 0 ' Anula la válvula
                                cambio = cambio + 1
                            Else
                                delzn = zn(colum) + longi(indj)

                                caudal = k(indj) * Math.Sqrt(dq)
                                ra = k(indj)

                                If Not (h1(colum) < delzn And indice(indj) > 0) Then
                                    refh = h1(colum) - delzn
                                    If Math.Abs(refh) > 0.0001 Then
                                        ncor2 = refh + dq
                                        k(indj) = caudal / Math.Sqrt(ncor2) ' recalcula el coeficiente reduciéndolo
                                        indice(indj) = -Math.Abs(indice(indj))
                                        cambio = cambio + 1
                                    End If
                                End If
                            End If

                        ' Same rules as type 5, but with the target zn(row) + longi at the
                        ' upstream node and the test h1(row) > target.
                        Case 6
                            p = 2
                            ra = k(indj)

                            If k(indj) = 0 Then
                                ra = 0
                            ElseIf h1(colum) >= h1(row) Then
                                ra = 0
                                k(indj) = 0
                                cambio = cambio + 1
                            Else
                                xzn = zn(row) + longi(indj)

                                caudal = k(indj) * Math.Sqrt(dq)
                                ra = k(indj)

                                If Not (h1(row) > xzn And indice(indj) > 0) Then
                                    refh = xzn - h1(row)
                                    If Math.Abs(refh) > 0.0001 Then
                                        ncor2 = refh + dq
                                        k(indj) = caudal / Math.Sqrt(ncor2)
                                        indice(indj) = -Math.Abs(indice(indj))
                                        cambio = cambio + 1
                                    End If
                                End If
                            End If

                        ' The reference node |indice| should sit at its zn + longi. When its head
                        ' is off by 1e-4 or more, k becomes dq + refh − flow/ket7, which works out
                        ' to k ± refh, with the sign following indice and the flow direction.
                        ' Example: k = 2, refh = 0.3, with positive indice and positive flow,
                        ' gives k = 2.3.
                        Case 7
                            ' Válvula de retención
                            caudal = (dq - k(indj)) * ket7
                            nodoRet = Math.Abs(indice(indj))
                            zref = zn(nodoRet) + longi(indj)
                            refh = h1(nodoRet) - zref
                            If Math.Abs(refh) < 0.0001 Then GoTo AsignaCaudal
                            If indice(indj) < 0 Then refh = -refh
                            If caudal < 0 Then refh = -refh
                            ncor2 = dq + refh
                            k(indj) = ncor2 - caudal / ket7
                            cambio = cambio + 1
                            GoTo AsignaCaudal
                    End Select

                    ' Math.Sign throws an exception for NaN, so a NaN head difference is given
                    ' zero flow first.
                    If Double.IsNaN(dq) Then
                        caudal = 0
                    Else
                        caudal = ra * Math.Abs(dq) ^ (1 / p) * Math.Sign(dq)
                    End If

AsignaCaudal:
                    qo(indj) = caudal

                    ' In this balance the flow leaves the first node and enters the second.
                    rhs(row) = rhs(row) + caudal
                    rhs(colum) = rhs(colum) - caudal

                Else
                    ' tramo con caudal distribuido
                    ra = 1 / (longi(indj) * k(indj) ^ p)
                    qini = (Math.Abs(dq) / (ra * longi(indj))) ^ (1 / p)
                    For itq = 1 To 100
                        caudal = (QDISTR(indj) * (p + 1) * Math.Abs(dq) / ra + Math.Abs(qini - QDISTR(indj) * longi(indj)) ^ (p + 1)) ^ (1 / (p + 1))
                        If Math.Abs((qini - caudal) / caudal) < 0.0001 Then GoTo Convergido
                        qini = caudal
                    Next
                    mensaje = 5
                    pantalla3(mensaje, 0, envsze, 0, eps, diferencia, nudo(iflag))
Convergido:
                    ' The higher-head end receives +Q; the lower end receives −Q plus the full
                    ' draw QDISTR·L.
                    If h1(row) > h1(colum) Then
                        rhs(row) = rhs(row) + caudal
                        rhs(colum) = rhs(colum) - caudal + QDISTR(indj) * longi(indj)
                    Else
                        rhs(colum) = rhs(colum) + caudal
                        rhs(row) = rhs(row) - caudal + QDISTR(indj) * longi(indj)
                    End If
                    qo(indj) = caudal
                End If

            Next indj

            ' verifica si alguna válvula ha cerrado en el paso actual
            For iperm = 1 To cnudo
                ' Type-35 outlets flip their ee(+1) state when h − zn crosses ee(+5), and any flip
                ' forces another outer pass.
                If tnudo(iperm) = 35 Then
                    lkndep = ijoe(iperm)
                    If ee(lkndep + 1) = 0 And h1(iperm) - zn(iperm) > ee(lkndep + 5) Then
                        ee(lkndep + 1) = 1
                        cambio = 1
                    ElseIf ee(lkndep + 1) = 1 And h1(iperm) - zn(iperm) < ee(lkndep + 5) Then
                        ee(lkndep + 1) = 0
                        cambio = 1
                    End If
                End If
            Next iperm

            ' When no state changed, the node balance is rebuilt from qo and the negative marks in
            ' indice are cleared. Message 6 is shown when the inner loop stopped before maxiter
            ' steps, otherwise message 4.
            If cambio = 0 Then

                For iperm = 1 To cnudo
                    rhs(iperm) = 0
                Next iperm

                ' balance de caudales en los nudos
                For iperm = 1 To ctramo
                    row = nudos(iperm, 1)
                    colum = nudos(iperm, 2)
                    caudal = qo(iperm)
                    rhs(row) = rhs(row) + caudal
                    rhs(colum) = rhs(colum) - caudal
                Next iperm

                For iperm = 1 To ctramo
                    indice(iperm) = Math.Abs(indice(iperm))
                Next iperm

                If maxitr < maxiter Then
                    mensaje = 6
                Else
                    mensaje = 4
                End If

                pantalla3(mensaje, 0, envsze, 0, eps, diferencia, nudo(iflag))

                Exit Sub
            End If

        Loop While cambio <> 0

        For iperm = 1 To ctramo
            indice(iperm) = Math.Abs(indice(iperm))
        Next iperm

    End Sub

    ''' <summary>
    ''' Pins equation iv of the envelope system to the value hd. Each coupling in row iv, and in
    ''' column iv as stored in later rows, is multiplied by hd, moved to the other row's rhs and
    ''' then zeroed. Row iv becomes diag 1 with rhs hd, and the matrix stays symmetric. It must be
    ''' called after every other term for that row and column has been added.
    ''' </summary>
    Public Sub cvcse(ByVal cnudo As Integer, ByVal iv As Integer, ByVal hd As Single, _
             ByVal xenv() As Integer, ByVal env() As Single, ByVal diag() As Single, ByVal rhs() As Single)

        Dim ipr As Integer
        Dim kstrt As Integer = xenv(iv)
        Dim kstop As Integer = xenv(iv + 1) - 1
        Dim iptr, indp, ipc As Integer

        If kstop >= kstrt Then
            For indp = kstrt To kstop ' bucle desde termino inferior hasta el ultimo
                ' Row iv holds columns iv − (kstop − kstrt + 1) to iv − 1. By symmetry, each entry
                ' also belongs to column iv of that earlier row.
                iptr = indp - kstop - 1 + iv
                rhs(iptr) = rhs(iptr) - env(indp) * hd
                env(indp) = 0 ' sustituye por un cero este término
            Next
        End If

        ' For each later row ipc, the entry in column iv sits at xenv(ipc + 1) − (ipc − iv), and
        ' it exists only if that index is not before the row's start. Example: row 6 spanning
        ' senv(8..10) (columns 3 to 5) has an entry for iv = 4 at index 9, but none for iv = 2,
        ' since 7 < 8.
        If iv <> cnudo Then
            For ipc = iv + 1 To cnudo
                ipr = xenv(ipc + 1) - (ipc - iv)
                If ipr >= xenv(ipc) Then
                    rhs(ipc) = rhs(ipc) - env(ipr) * hd
                    env(ipr) = 0
                End If
            Next
        End If

        diag(iv) = 1
        rhs(iv) = hd
    End Sub

    ''' <summary>
    ''' Forward substitution L·y = b, done in place in rhs, for the factor stored as diag plus
    ''' envelope. Leading zeros in rhs are skipped because their y values are zero, and when every
    ''' entry is zero the routine returns at once. prevln is the last row with a nonzero result.
    ''' When it lies before a row's first stored column, every value that row would multiply is
    ''' zero, so the dot product is skipped.
    ''' </summary>
    Public Sub elslv(ByVal cnudo As Integer, ByVal xenv() As Integer, ByVal env() As Single, ByVal diag() As Single, ByVal rhs() As Single)
        Dim contor As Integer
        Dim length As Integer
        Dim nxtm2 As Integer = 0

        ' busca el primer término no nulo
        Do
            nxtm2 = nxtm2 + 1
            If rhs(nxtm2) <> 0 Then Exit Do
            If nxtm2 >= cnudo Then Exit Sub
        Loop

        Dim kstrt, kstop, iptr As Integer
        Dim prevln As Integer = 0
        Dim term As Single
        Dim j, kenv As Integer

        For j = nxtm2 To cnudo
            length = xenv(j + 1) - xenv(j)
            ' The width is capped at j − 1, since a row cannot reach columns before column 1.
            If length >= j Then length = j - 1
            term = rhs(j)
            iptr = j - length
            rhs(j) = 0
            If length = 0 Or prevln < iptr Then
            Else
                ' hay por lo menos una multiplicación que hacer
                kstrt = xenv(j + 1) - length
                kstop = xenv(j + 1) - 1
                For kenv = kstrt To kstop
                    term = term - env(kenv) * rhs(iptr)
                    iptr = iptr + 1
                Next
                contor = contor + length
            End If

            If term = 0 Then Continue For
            rhs(j) = term / diag(j)
            contor = contor + 1
            prevln = j
        Next
    End Sub

    ''' <summary>
    ''' Forward substitution used by esfct on a block of the factor. Rows ifi .. ifi + neqns − 1 of
    ''' L solve for the neqns envelope entries of another row, stored in env from index ixe onward,
    ''' in place. Row widths are capped at j − 1, so only columns inside the block take part.
    ''' </summary>
    Public Sub elslv1(ByVal neqns As Integer, ByVal ifi As Integer, ByVal ixe As Integer, ByVal iba As Integer, ByVal xenv() As Integer, ByVal env() As Single, ByVal diag() As Single)
        Dim contor As Integer
        Dim length As Integer
        Dim nxtm2 As Integer = 0

        Do
            nxtm2 = nxtm2 + 1
            If env(nxtm2 + ixe - 1) <> 0 Then Exit Do
            If nxtm2 >= neqns Then Exit Sub
        Loop

        Dim kstrt, kstop, iptr As Integer
        Dim prevln As Integer = 0
        Dim term As Single
        Dim j, kenv As Integer

        For j = nxtm2 To neqns
            length = xenv(j + 1 + ifi - 1) - xenv(j + ifi - 1)
            If length >= j Then length = j - 1
            term = env(j + ixe - 1)
            iptr = j - length
            env(j + ixe - 1) = 0
            If length = 0 Or prevln < iptr Then
            Else
                kstrt = xenv(j + 1 + ifi - 1) - length
                kstop = xenv(j + 1 + ifi - 1) - 1
                For kenv = kstrt To kstop
                    term = term - env(kenv) * env(iptr + ixe - 1)
                    iptr = iptr + 1
                Next
                contor = contor + length
            End If

            If term = 0 Then Continue For
            env(j + ixe - 1) = term / diag(j + ifi - 1)
            contor = contor + 1
            prevln = j
        Next
    End Sub

    ''' <summary>
    ''' Envelope Cholesky factorization A = L·Lᵀ, done in place row by row. For row i, elslv1 uses
    ''' the already-factored rows covered by its envelope to solve for the row's off-diagonal
    ''' entries, and the diagonal becomes √(a_ii − Σ of their squares). A zero or negative pivot
    ''' stops the work and sets iflag to that row; on success iflag is not touched. Example: [[4,
    ''' −2], [−2, 5]] gives diag 2, then the entry −2/2 = −1, then diag √(5 − 1) = 2.
    ''' </summary>
    Public Sub esfct(ByVal cnudo As Integer, ByVal xenv() As Integer, ByVal env() As Single, ByVal diag() As Single, ByRef iflag As Short)
        Dim i, contor As Integer

        ' If the first pivot is not positive, execution goes straight to Singular with i = 1.
        If diag(1) <= 0 Then
            i = 1
        Else
            diag(1) = Math.Sqrt(diag(1))
            If cnudo = 1 Then Exit Sub

            Dim length, ifirst, ixenv, iband As Integer
            Dim s, compsub As Single
            Dim jenv As Integer

            For i = 2 To cnudo
                ixenv = xenv(i)
                length = xenv(i + 1) - ixenv
                compsub = diag(i)

                If length <> 0 Then
                    ifirst = i - length
                    elslv1(length, ifirst, ixenv, length, xenv, env, diag)

                    iband = xenv(i + 1) - 1
                    For jenv = ixenv To iband
                        s = env(jenv)
                        compsub = compsub - s * s
                    Next
                End If

                If compsub <= 0 Then GoTo Singular

                diag(i) = Math.Sqrt(compsub)
                contor = contor + length
            Next
            Exit Sub
        End If

Singular:
        iflag = CShort(i)
    End Sub

    ''' <summary>
    ''' Back substitution Lᵀ·x = y in place in rhs, from the last row to the first. After row n is
    ''' divided by its diagonal, the result times row n's stored entries is subtracted from the
    ''' earlier rows those entries belong to, which is column n of Lᵀ. Zero entries are skipped
    ''' because they would change nothing.
    ''' </summary>
    Public Sub euslv(ByVal cnudo As Integer, ByVal xenv() As Integer, ByVal env() As Single, _
                     ByVal diag() As Single, ByVal rhs() As Single)

        Dim nxtm2 As Integer = cnudo + 1
        Dim length, istrt, istop, kenv, contor As Integer
        Dim td As Single
        Dim i As Integer

        Do
            nxtm2 = nxtm2 - 1
            If nxtm2 = 0 Then Exit Do
            If rhs(nxtm2) = 0 Then Continue Do
            td = rhs(nxtm2) / diag(nxtm2)
            rhs(nxtm2) = td
            contor = contor + 1
            length = xenv(nxtm2 + 1) - xenv(nxtm2)
            If length >= nxtm2 Then length = nxtm2 - 1
            If length <> 0 Then
                istrt = nxtm2 - length
                istop = nxtm2 - 1
                kenv = xenv(nxtm2 + 1) - length

                For i = istrt To istop
                    rhs(i) = rhs(i) - td * env(kenv)
                    kenv = kenv + 1
                Next i

                contor = contor + length
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Moves a solution from solver order to node order, since entry n belongs to node perm(n).
    ''' diag serves as the temporary array and is left holding the reordered values. Example: perm =
    ''' (3, 1, 2) and rhs = (a, b, c) give rhs = (b, c, a).
    ''' </summary>
    Public Sub permv(ByVal cnudo As Integer, ByVal diag() As Single, ByVal perm() As Integer, ByVal rhs() As Single)
        Dim n, m As Integer
        For n = 1 To cnudo
            diag(perm(n)) = rhs(n)
        Next

        For m = 1 To cnudo
            rhs(m) = diag(m)
        Next
    End Sub

    ''' <summary>
    ''' Tests whether every node can be reached from node 1 through the links. It sweeps the unused
    ''' links repeatedly; a link with exactly one reached end marks its other end, and sweeping
    ''' stops when a pass marks nothing. flag ends as 0 when all nodes are reached and 1 otherwise.
    ''' Each sweep covers all links, so a chain numbered against the sweep direction needs one sweep
    ''' per link.
    ''' </summary>
    Public Sub RedConexa(ByVal nudos(,) As Integer, ByVal cnudo As Integer, _
                         ByVal ctramo As Integer, ByRef flag As Short)

        Dim lkcaux, lkraux As Integer
        Dim taux() As Short
        Dim naux(cnudo) As Short
        taux = New Short(ctramo) {}
        Dim n, m As Integer

        naux(1) = 1

        For n = 2 To cnudo
            naux(n) = 0
        Next

        For m = 1 To ctramo
            taux(m) = 0
        Next

        Do
            flag = 0
            For m = 1 To ctramo
                If taux(m) = 0 Then
                    lkcaux = nudos(m, 1)
                    lkraux = nudos(m, 2)
                    If naux(lkcaux) <> 0 Then
                        If naux(lkraux) = 0 Then
                            naux(lkraux) = 1
                            taux(m) = 1
                            flag = 1
                        End If
                    ElseIf naux(lkraux) <> 0 Then
                        naux(lkcaux) = 1
                        taux(m) = 1
                        flag = 1
                    End If
                End If
            Next m
        Loop While flag = 1

        For n = 1 To cnudo
            If naux(n) = 0 Then
                flag = 1
                Exit Sub
            End If
        Next n

    End Sub

    ''' <summary>
    ''' Derives link flows from node net flows instead of from head differences. Net flows of the
    ''' boundary nodes come from their own curves at the current heads. Type-4 links keep their
    ''' flows from qo and count as assigned, and type-7 nodes are marked done. AsignarGasto then
    ''' settles every link that is the only unassigned one at some node. When no such node exists,
    ''' the unassigned link with the largest head difference is taken as known from qo, and the loop
    ''' continues until no link is unassigned.
    ''' </summary>
    Public Sub AjustarGastos(ByVal ijoe() As Integer, ByVal ee() As Single, _
                             ByVal tnudo() As Integer, ByVal nudos(,) As Integer _
                             , ByVal qo() As Single, ByVal h1() As Double, _
                             ByVal zn() As Single, ByVal cnudo As Integer, ByVal ctramo As Integer)

        Dim auxil, a, b As Single
        Dim itera As Short
        Dim faux, FlujoAsig, discr As Single
        Dim lookr, lookc, NumFlujosAsig, idiag As Integer
        Dim ListoNumAsig() As Short
        Dim delh, valorpreajuste As Single
        Dim FlujoNeto(cnudo) As Single
        Dim ListoTramAsig(ctramo) As Short
        ReDim ListoNumAsig(cnudo)
        Dim pendientes, I, iv As Integer

        For I = 1 To cnudo
            idiag = ijoe(I)

            Select Case tnudo(I)
                Case 8, 9, 11, 12
                    ' DifCot, Lámina a presión, Lámina libre calculada con Torricelli 
                    delh = h1(I) - zn(I)
                    If delh > 0.0 Then
                        auxil = Math.Sqrt(delh)
                        FlujoNeto(I) = ee(idiag + 11) * auxil
                    End If

                Case 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24
                    a = ee(idiag + 49) / ee(idiag + 48)
                    b = (ee(idiag + 50) + ee(idiag + 37) - h1(I)) / ee(idiag + 48)

                    discr = 1 - 4 * b / a ^ 2
                    If discr > 0 Then
                        auxil = Math.Sqrt(1 - 4 * b / a ^ 2)
                        If a < 0 Then auxil = -auxil

                        FlujoNeto(I) = -(0.5 * a * (-1 + auxil))
                    End If

                Case 25, 26
                    ' Válvula de Globo
                    auxil = 1 + ((1 - ee(idiag + 7)) * ee(idiag + 1) * ee(idiag + 14)) ^ 2 * ee(idiag + 12) / ee(idiag + 13)
                    a = -2 * ee(idiag + 1) * ee(idiag + 7) * ee(idiag + 14)
                    b = (ee(idiag + 1) * ee(idiag + 7) * ee(idiag + 14)) ^ 2 - _
                         ((1 - ee(idiag + 7)) * ee(idiag + 1) * ee(idiag + 14)) ^ 2 / ee(idiag + 13) * (h1(I) - ee(idiag + 11))
                    a = a / auxil
                    b = b / auxil

                    discr = 1 - 4 * b / a ^ 2
                    If discr > 0 Then
                        auxil = Math.Sqrt(1 - 4 * b / a ^ 2)
                        If a < 0 Then auxil = -auxil

                        FlujoNeto(I) = 0.5 * a * (-1 + auxil)
                    End If

                Case 34
                    ' Válvula restitutiva
                    FlujoNeto(I) = ee(idiag + 1)

                Case 35
                    If ee(idiag + 1) = 1 Then
                        valorpreajuste = ee(idiag + 6)
                    Else
                        valorpreajuste = 0
                        delh = h1(I) - zn(I)
                        If delh > 0 Then
                            auxil = Math.Sqrt(delh)
                            valorpreajuste = ee(idiag + 11) * auxil
                        End If
                    End If
                    FlujoNeto(I) = valorpreajuste

                Case 36, 37
                    FlujoNeto(I) = -ee(idiag + 1)

                Case Else
                    FlujoNeto(I) = 0
            End Select

            ListoNumAsig(I) = 0

        Next

        ' Inicializa el Flujo de Salida de todos los tramos
        For iv = 1 To ctramo
            ' The net flows of a type-4 link's end nodes are set from its qo value, replacing
            ' whatever was computed above.
            If TTRAMO(iv) = 4 Then
                lookr = nudos(iv, 1)
                lookc = nudos(iv, 2)
                FlujoNeto(lookc) = -qo(iv)
                FlujoNeto(lookr) = qo(iv)
                ListoTramAsig(iv) = 1
            Else
                ListoTramAsig(iv) = 0
            End If
        Next

        ' Inicializa el estado de las válvulas independiente del flujo neto indicado
        For I = 1 To cnudo
            If tnudo(I) = 7 Then
                ListoNumAsig(I) = 1
            End If
        Next

        Do
            itera = 0

            For I = 1 To cnudo
                ' Or combines the 0/1 results, so itera is 1 when any node made progress during
                ' this sweep.
                itera = itera Or AsignarGasto(I, FlujoNeto, ListoNumAsig, ListoTramAsig)
            Next I

            If itera = 0 Then

                ' Buscar el tramo con mayor diferencia de altura sin asignar
                FlujoAsig = 0
                NumFlujosAsig = 0

                For iv = 1 To ctramo
                    If ListoTramAsig(iv) = 0 Then
                        lookr = nudos(iv, 1)
                        lookc = nudos(iv, 2)
                        faux = Math.Abs(h1(lookr) - h1(lookc))

                        If faux > FlujoAsig Then
                            FlujoAsig = faux
                            NumFlujosAsig = iv
                        End If
                    End If
                Next

                ' When every remaining link has zero head difference, the first unassigned link is
                ' taken instead.
                If NumFlujosAsig = 0 Then
                    ' elige cualquier tramo no asignado
                    For iv = 1 To ctramo
                        If ListoTramAsig(iv) = 0 Then
                            lookr = nudos(iv, 1)
                            lookc = nudos(iv, 2)
                            FlujoAsig = faux
                            NumFlujosAsig = iv
                            Exit For
                        End If
                    Next
                End If

                ' Marcar aquellos tramos que ya han sido asignados y usados
                lookr = nudos(NumFlujosAsig, 1)
                ' The chosen link's qo is subtracted at its second node and added at its first,
                ' and both nodes are then retried.
                lookc = nudos(NumFlujosAsig, 2)
                ListoTramAsig(NumFlujosAsig) = 1
                FlujoNeto(lookc) = FlujoNeto(lookc) - qo(NumFlujosAsig)
                itera = AsignarGasto(lookc, FlujoNeto, ListoNumAsig, ListoTramAsig)
                FlujoNeto(lookr) = FlujoNeto(lookr) + qo(NumFlujosAsig)
                itera = AsignarGasto(lookr, FlujoNeto, ListoNumAsig, ListoTramAsig)
            End If

            pendientes = 0

            ' The scan stops at the first unassigned link, because pendientes only needs to tell
            ' whether any remain.
            For iv = 1 To ctramo
                If ListoTramAsig(iv) = 0 Then
                    pendientes = pendientes + 1
                    Exit For
                End If
            Next
        Loop While pendientes <> 0

    End Sub

    ''' <summary>
    ''' Tries to settle node i. If exactly one unassigned link touches it, that link's flow follows
    ''' from the node's net flow QANudo(i), the value is passed to the link's other end, and that
    ''' end is tried next by recursion. A node with no unassigned link is marked done. It returns 1
    ''' only when a flow was assigned; the ByVal arrays still pass their element writes back to the
    ''' caller.
    ''' </summary>
    Public Function AsignarGasto(ByVal i As Integer, ByVal QANudo() As Single, ByVal NListo() As Short, _
                                 ByVal TListo() As Short) As Short

        Dim lktn As Integer
        Dim itr As Short
        Dim inurl, iv As Integer

        ' Buscar los caudales y comprobar que existe una sola incognita
        If NListo(i) = 0 Then ' caso que todavía no se ha establecido el caudal
            itr = 0
            For iv = 1 To ctramo
                If TListo(iv) = 0 Then
                    If nudos(iv, 1) = i Then
                        ' Es inicio de la conducción
                        itr = itr + 1
                        lktn = -iv
                    ElseIf nudos(iv, 2) = i Then
                        ' Es final del tramo
                        itr = itr + 1
                        lktn = iv
                    End If
                End If
            Next

            Select Case itr

                Case 0
                    ' Nothing is left to solve at this node, so it is marked done and 0 is
                    ' returned.
                    NListo(i) = 1

                Case 1
                    ' Tramo desconocido
                    If lktn < 0 Then
                        lktn = Math.Abs(lktn)
                        qo(lktn) = -QANudo(i)
                        inurl = nudos(lktn, 2)
                        QANudo(inurl) = QANudo(inurl) + QANudo(i)
                        TListo(lktn) = 1

                        ' Siguiente nudo, el del otro extremo del tramo
                        AsignarGasto(inurl, QANudo, NListo, TListo)
                    Else
                        qo(lktn) = QANudo(i)
                        inurl = nudos(lktn, 1)
                        QANudo(inurl) = QANudo(inurl) + QANudo(i)
                        TListo(lktn) = 1

                        ' Siguiente nudo, el del otro extremo del tramo
                        AsignarGasto(inurl, QANudo, NListo, TListo)
                    End If

                    AsignarGasto = 1
                    Exit Function
            End Select
        End If

        AsignarGasto = 0
    End Function

    ''' <summary>
    ''' Computes the flow of every link from the current heads in h1 and stores it in qo, with the
    ''' same per-type rules as the flow stage of ahps except where noted below. It works directly on
    ''' the shared arrays and may switch link states (longi for type 2; k and indice for types 5, 6
    ''' and 7), and later calls read those states.
    ''' </summary>
    Public Sub GastosEnTramos()

        ' Metodo que calcula los caudales de cada tramo del problema

        Dim p, ra As Single
        Dim a, rugos, refh, diam, dq, ncor2 As Single
        Dim discr As Single
        Dim fric, xzn, delzn, qdis, zref As Single
        Dim nodoIni, nodoFin As Integer
        Dim isub As Short
        Dim t, lkndep As Integer
        Dim v As Single
        Dim nodoRet As Short
        Dim qini, caudal, Reynolds, d, velocidad As Single
        Dim cambio As Short
        Dim j, itq As Integer
        Dim b As Single

        ' Inicia el vector de consumos
        For t = 1 To cnudo
            rhs(t) = 0
        Next t

        cambio = 0
        For j = 1 To ctramo ' Busca en cada tramo

            nodoIni = nudos(j, 1)
            nodoFin = nudos(j, 2)

            dq = h1(nodoIni) - h1(nodoFin)

            If qdistr(j) = 0 Then

                Select Case TTRAMO(j)
                    Case 0
                        Select Case formula
                            Case "H"
                                ra = k(j)
                                p = 1.852
                                qdis = 0
                            Case "M"
                                ra = k(j)
                                p = 2
                                qdis = 0
                            Case "D"
                                p = 2
                                qdis = 0
                                isub = CShort(indice(j))
                                rugos = cc(isub)
                                diam = dia(isub)

                                If Math.Abs(dq) > 0.000001 Then
                                    caudal = k(j) * Math.Abs(dq) ^ (1 / p - 1) * dq ' aproximación
                                Else
                                    caudal = 0.000001
                                End If

                                velocidad = Math.Abs(caudal / (0.7854 * diam ^ 2))
                                Reynolds = velocidad * diam / 0.000001
                                fric = 0.25 / (Math.Log10(rugos / (3700 * diam) + 5.74 / (Reynolds ^ 0.9))) ^ 2 ' Colebrook-White
                                ra = Math.Sqrt(12.10266 * diam ^ 5 / (fric * longi(j))) ' segun Darcy

                                ' APROXIMACION DE NUEVO CON RUGOSIDAD DE DARCY
                                p = 2
                                If Math.Abs(dq) > 0.000001 Then
                                    caudal = ra * Math.Abs(dq) ^ (1 / p - 1) * dq
                                Else
                                    caudal = 0.000001
                                End If

                                velocidad = Math.Abs(caudal / (0.7854 * diam ^ 2))
                                Reynolds = velocidad * diam / 0.000001
                                fric = 0.25 / (Math.Log10(rugos / (3700 * diam) + 5.74 / (Reynolds ^ 0.9))) ^ 2
                                ra = Math.Sqrt(12.10266 * diam ^ 5 / (fric * longi(j)))

                                p = 2
                        End Select

                    Case 1, 3 ' Tubo de sección constante segun MANNING
                        ra = k(j)
                        p = 2

                    ' Uses the same open/closed switching as ahps. Right after ahcp, every such
                    ' valve starts open because longi is 0.
                    Case 2 ' Válvula de compuerta o mariposa
                        p = 2
                        If longi(j) = 0 Then
                            If dq > 0 Then
                                ra = k(j)
                            Else
                                ' Dispositivo anti-retorno
                                ra = 0
                                longi(j) = 1.0
                                cambio = 1
                            End If
                        Else
                            If dq <= 0 Then
                                ra = 0
                            Else
                                longi(j) = 0
                                cambio = 1
                            End If
                        End If

                    Case 4 ' Válvulas reductoras de presión
                        lkndep = ijoe(nodoIni)
                        a = ee(lkndep + 49) / ee(lkndep + 48)
                        b = (ee(lkndep + 50) + dq) / ee(lkndep + 48)

                        discr = 1 - 4 * b / a ^ 2
                        ' A negative discriminant means there is no real root, and the flow is set
                        ' to zero; a zero discriminant still gives the root −a/2.
                        If discr < 0 Then
                            caudal = 0
                            GoTo AsignaCaudal
                        End If

                        d = Math.Sqrt(discr)             ' raiz 

                        If a < 0 Then
                            d = -d
                        End If

                        caudal = 0.5 * a * (-1 + d)
                        GoTo AsignaCaudal

                    ' Uses the same target-level rescaling of k as the type-5 flow rules in ahps.
                    Case 5   ' Valvula de Exceso
                        p = 2
                        ra = k(j)

                        If k(j) = 0 Then
                            ra = 0
                        ElseIf h1(nodoFin) >= h1(nodoIni) Then
                            ra = 0
                            k(j) = 0
                            cambio = cambio + 1
                        Else
                            delzn = zn(nodoFin) + longi(j)
                            caudal = k(j) * Math.Sqrt(dq)
                            ra = k(j)

                            If Not (h1(nodoFin) < delzn And indice(j) > 0) Then
                                refh = h1(nodoFin) - delzn
                                If Math.Abs(refh) > 0.0001 Then
                                    ncor2 = refh + dq
                                    k(j) = caudal / Math.Sqrt(ncor2)
                                    indice(j) = -Math.Abs(indice(j))
                                    cambio = cambio + 1
                                End If
                            End If
                        End If

                    Case 6
                        p = 2
                        ra = k(j)

                        If k(j) = 0 Then
                            ra = 0
                        ElseIf h1(nodoFin) >= h1(nodoIni) Then
                            ra = 0
                            k(j) = 0
                            cambio = cambio + 1
                        Else
                            xzn = zn(nodoIni) + longi(j)
                            caudal = k(j) * Math.Sqrt(dq)
                            ra = k(j)

                            If Not (h1(nodoIni) > xzn And indice(j) > 0) Then
                                refh = xzn - h1(nodoIni)
                                If Math.Abs(refh) > 0.0001 Then
                                    ncor2 = refh + dq
                                    k(j) = caudal / Math.Sqrt(ncor2)
                                    indice(j) = -Math.Abs(indice(j))
                                    cambio = cambio + 1
                                End If
                            End If
                        End If

                    ' Shifts k by ±refh, as in ahps.
                    Case 7 ' Válvula de retención
                        caudal = (dq - k(j)) * ket7
                        nodoRet = CShort(Math.Abs(indice(j)))
                        zref = zn(nodoRet) + longi(j)
                        refh = h1(nodoRet) - zref
                        If Math.Abs(refh) < 0.0001 Then GoTo AsignaCaudal
                        If indice(j) < 0 Then refh = -refh
                        If caudal < 0 Then refh = -refh
                        ncor2 = dq + refh
                        k(j) = ncor2 - caudal / ket7
                        cambio = cambio + 1
                        GoTo AsignaCaudal
                End Select

                ' calcula el caudal
                If Math.Abs(dq) > 0.000001 Then
                    v = ra * Math.Abs(dq) ^ (1 / p - 1)
                Else
                    v = 0
                End If
                caudal = v * dq

AsignaCaudal:
                qo(j) = caudal

            Else
                ' tramo con caudal distribuido
                If formula = "H" Then p = 1.852 Else p = 2
                ra = 1 / (longi(j) * k(j) ^ p)
                qini = (Math.Abs(dq) / (ra * longi(j))) ^ (1 / p)
                For itq = 1 To 100
                    caudal = (qdistr(j) * (p + 1) * Math.Abs(dq) / ra + Math.Abs(qini - qdistr(j) * longi(j)) ^ (p + 1)) ^ (1 / (p + 1))
                    If Math.Abs((qini - caudal) / caudal) < 0.0001 Then Exit For
                    qini = caudal
                Next
                qo(j) = caudal
            End If

        Next j
    End Sub
End Class
