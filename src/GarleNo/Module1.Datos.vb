Module Module1

    Public cnudo, ctramo, dimen, cindice, nudmax, tramax, envsze As Integer
    Public proy1, proy2, varia, fecha, obser, fichero As String
    Public formula As String
    Public cpunto, cstra, cstrmax, vacio As Integer
    Public resp2 As Integer
    Public Nombre As String
    Public NombreRes As String
    Public h(2), a(2), f(2), ee(2), cc(2), mza(2, 10), rhs(2), z(2), zn(2), k(2) As Single
    Public rmin(40), rmax(40), qvmax(2), qo(2), vmax(2) As Single
    Public nimpi(14) As Integer
    Public longi(2), qd(2), qn(2) As Single
    Public vmaxn(2), qvmaxn(2), qa(2), vvac(2), vvacn(2), rtr(2) As Single
    Public ijo(2), ijoe(3), zca(2) As Integer
    Public tramo(2), nudo(2) As String
    Public tvalvula(6) As String
    Public TTRAMO(2) As Integer
    Public tnudo(2) As Integer
    Public dia(40) As Single
    Public indice(2), nudos(2, 2) As Integer
    Public iflag As Short
    Public mensaje As Short
    Public eps As Single
    Public maxiter As Short
    Public DIFMAX As Single
    Public ket7 As Single
    Public HuboCambios As Boolean = False
    Public SimulacionYa As Boolean
    Public descn(48) As String
    Public desct(7) As String
    ''' <summary>
    ''' grafico and qnt each hold 32768 by 15 Single values, about 1.9 MB apiece, allocated when the
    ''' module is first used.
    ''' </summary>
    Public grafico(32767, 14) As Single
    Public qnt(32767, 14) As Single
    Public hmax(2), hmin(2) As Single
    Public hcamara(2000) As Single
    Public nodo As Integer
    Public qdistr(2) As Single
    Public reajuste As Boolean = False
    Public h1(2) As Double
    Public za(2, 10) As Single
    Public t, dt, iinter As Single
    Public itg, caso, nodoF4, tramoF3, Rapidez, RowIndex, inn As Integer
    Public detenido, terminar, F3activo, F4activo As Boolean
    Public puntos(2), limx(2) As Integer
    Public acor(2), hn(2), perd(2) As Single
    Public cdn(48) As Integer
    Public revoluc(32767, 14) As Single
    Public lista As New LinkedList(Of Integer)
    Public CurvasWHT As New List(Of Double(,))
    ''' <summary>
    ''' Duration to model (s), set in Form5; 0 until then (Form5.Predeterminar gives the default).
    ''' </summary>
    Public tfinal As Single
    ''' <summary>
    ''' Live view of the run, set in Form5: the caso of Form7, 3 (head line along tramoF3 or the
    ''' route) or 4 (H(t) at the nimpi nodes).
    ''' </summary>
    Public vista As Integer

    ''' <summary>
    ''' Resizes nudos to rows 0 to NuevaD and keeps the leading rows. Array.Copy treats a
    ''' two-dimensional array as one flat run in row order. Rows stay aligned only because the
    ''' column count (0 to 2) is the same before and after.
    ''' </summary>
    Public Sub RedimPreserve2Dnudos(ByVal NuevaD As Integer)
        ' Copiar matriz existente en una matriz temporal
        Dim VieAnd(,) As Integer
        Dim VieA As Integer
        VieA = UBound(nudos, 1)
        ReDim VieAnd(VieA, 2)
        Array.Copy(nudos, VieAnd, nudos.Length)

        ' Redimensionar la matriz original
        ReDim nudos(NuevaD, 2)

        ' Si la dimensión actual de columnas de la matriz original 
        ' sobrepasa la dimensión de la matriz temporal. 
        ' Copiar toda la matriz temporal a la nueva matriz original.

        If (NuevaD > VieA) Then
            ' When growing, every old value is copied and the new rows stay at 0.
            Array.Copy(VieAnd, nudos, VieAnd.Length)
        Else
            ' When shrinking, only as many values as the new array holds are copied, and the last
            ' rows are dropped. For example, rows 0 to 5 (18 values) cut to rows 0 to 3 copies the
            ' first 12.
            Array.Copy(VieAnd, nudos, nudos.Length)
        End If
    End Sub

    ''' <summary>
    ''' Same flat row-order copy as in RedimPreserve2Dnudos, here with rows of 11 values (columns 0
    ''' to 10). The column count must stay the same for rows to line up.
    ''' </summary>
    Public Sub RedimPreserveZa(ByVal NuevaD As Integer, ByRef a(,) As Single)
        ' Copiar matriz existente en una matriz temporal
        Dim VieAnd(,) As Single
        Dim VieA As Integer
        VieA = UBound(a, 1)
        ReDim VieAnd(VieA, 10)
        Array.Copy(a, VieAnd, a.Length)

        ' Redimensionar la matriz original
        ReDim a(NuevaD, 10)

        ' Si la dimensión actual de columnas de la matriz original 
        ' sobrepasa la dimensión de la matriz temporal. 
        ' Copiar toda la matriz temporal a la nueva matriz original.

        If (NuevaD > VieA) Then
            Array.Copy(VieAnd, a, VieAnd.Length)
        Else
            Array.Copy(VieAnd, a, a.Length)
        End If
    End Sub

    ''' <summary>
    ''' Copies rows and columns 1 to 10 only, so row 0 and column 0 are not carried over. When
    ''' growing, rows Dviejo + 1 to Dnuevo start at 0. Dviejo must not exceed the current upper
    ''' bound of a.
    ''' </summary>
    Public Sub REDIMENza(ByVal Dviejo As Integer, ByVal Dnuevo As Integer, ByRef a(,) As Single)
        Dim i As Integer
        Dim j As Integer
        Dim aux(Dnuevo, 10) As Single

        If Dnuevo > Dviejo Then
            For i = 1 To Dviejo
                For j = 1 To 10
                    aux(i, j) = a(i, j)
                Next j
            Next i
            For i = Dviejo + 1 To Dnuevo
                For j = 1 To 10
                    aux(i, j) = 0.0#
                Next j
            Next i
        Else
            For i = 1 To Dnuevo
                For j = 1 To 10
                    aux(i, j) = a(i, j)
                Next j
            Next i
        End If

        ReDim a(Dnuevo, 10)

        For i = 1 To Dnuevo
            For j = 1 To 10
                a(i, j) = aux(i, j)
            Next j
        Next i

        Exit Sub
    End Sub

    '============================
    Public Function errores() As Integer
        'PROGRAMA PARA DETECTAR ERRORES EN LOS DATOS INTRODUCIDOS
        '=======================================================
        Dim Fila, Col, resp2, n1, n2, jo As Integer
        Dim conectado As Boolean
        Dim errore As Integer = 0
        Dim resp3 As Short

        '-----------------------------------------------------------------
        'VERIFICAR ENTRADA DEL NÚMERO DE NUDOS (SI LO HUBIERA).
        resp3 = 0
        ' Returns the number of problems found; 0 means the data can be run. Each problem shows a
        ' Confirm dialog, and answering No jumps to Salir, which returns the count so far. With no
        ' nodes and no sections, only this one error is counted and nothing else is checked.
        If cnudo <= 0 And ctramo <= 0 Then
            errore = 1
            ShowMsg("   Няма въведени данни." + vbCrLf + _
                    "   Изпълнението не е възможно.", _
                    "", ShowMsgImage.Critical, "Грешка в данните")
        Else
            'Verificando entrada de los nudos..
            '========================================================================
            If cnudo <= 0 Then
                'ERROR DE ENTRADA DE NÚMERO DE NUDOS, NO PROSIGUE EL PROCESO.
                errore = errore + 1
                resp2 = ShowMsg("  Няма данни за възлите." + vbCrLf + _
                                "  Изпълнението не е възможно.", _
                                "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните")
                ' resp2 here is the local declared in this function, not the module variable of
                ' the same name.
                If resp2 = DialogResult.No Then
                    GoTo Salir
                End If
            End If
            '-----------------------------------------------------------------
            ' VERIFICAR ENTRADA DEL NÚMERO DE TRAMOS (SI LO HUBIERA).
            '========================================================================
            If ctramo <= 0 Then
                'ERROR DE ENTRADA DE NÚMERO DE TRAMOS, NO PROSIGUE EL PROCESO.
                errore = errore + 1
                resp2 = ShowMsg(" Няма данни за участъците." + vbCrLf + _
                                " Изпълнението не е възможно.", _
                                "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните")
                If resp2 = DialogResult.No Then
                    GoTo Salir
                End If
            End If
            'SE VERIFICA QUE EL ERROR NO SE DEBIDO A QUE EXISTAN NUDOS QUE NO COINCIDEN
            'CON LOS TRAMOS.
            '===========================================================
            For Fila = 1 To cnudo
                ' For each node number, scan the sections for one that has it at either end. The
                ' jump to 4 ends the scan at the first match. If ctramo is 0 and the user chose to
                ' continue, every node is reported here.
                conectado = False
                For Col = 1 To ctramo
                    n1 = nudos(Col, 1)
                    n2 = nudos(Col, 2)
                    If n1 = Fila Or n2 = Fila Then
                        conectado = True
                        GoTo 4
                    End If
                Next Col
4:              If Not conectado Then
                    'HAY NUDOS QUE NO COINCIDEN CON LOS TRAMOS. NO PROSIGUE EL PROGRAMA.
                    errore = errore + 1
                    resp2 = ShowMsg(" Възелът " + nudo(Fila) + " не участва в никой участък." + vbCrLf + _
                                    "Изпълнението не е възможно.", _
                                    "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните")
                    If resp2 = DialogResult.No Then
                        GoTo Salir
                    End If
                End If
            Next Fila
            'VERIFICADOS LOS NUDOS AHORA SE VERIFICAN LOS TRAMOS.
            'SE VERIFICAN CON ERRORES NO PREGUNTADOS DESDE EL PRINCIPIO.
            '======================================================================
            For Fila = 1 To cnudo
                ' ijoe(Fila) is the start of this node's block in ee, and each value below is read
                ' as ee(jo + offset). The checks test only the sign, so they give the same result
                ' before or after cu scales the values.
                jo = ijoe(Fila)
                Select Case tnudo(Fila)

                    Case 8, 9, 11, 12
                        'NODO DE TIPO 8, 9, 11, 12
                        '===============================
                        '****VERIFICANDO ERRORES 2, 3 Y 4 ****
                        'H, HMAYOR.
                        If ee(jo + 5) <= 0 Then
                            errore = errore + 1
                            resp2 = ShowMsg("Възел: " + nudo(Fila) + _
                                            vbCrLf + _
                                            "Номинален напор <= 0" + _
                                            vbCrLf + _
                                            " Изпълнението не е възможно." + _
                                            vbCrLf + _
                                            " Изпълнението не е възможно.", "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните")
                            If resp2 = DialogResult.No Then
                                GoTo Salir
                            End If
                        End If
                        'QO, DEBITO MAYOR.
                        If ee(jo + 6) <= 0 Then
                            errore = errore + 1
                            resp2 = ShowMsg("Възел: " + nudo(Fila) + _
                                            vbCrLf + _
                                            "Номинален дебит <= 0" + _
                                            vbCrLf + _
                                            " Изпълнението не е възможно.", _
                                            "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните")
                            If resp2 = DialogResult.No Then
                                GoTo Salir
                            End If
                        End If
                        'NODO DE TIPO 13, 14, 32, 48.
                        '==========================

                    Case 13, 14, 32, 48
                        ' checkbom adds its own errors to errore through ByRef. It returns 2 only
                        ' when the user chose to stop.
                        resp3 = checkbom(errore, Fila, jo)
                        If resp3 = 2 Then
                            GoTo Salir
                        End If

                        'NODO 25: DATOS DE LA ENTRADA EN LA TUBERÍA.
                        '=========================================
                    Case 25, 26

                        'NP, NÚMERO DE BOMBAS.
                        If ee(jo + 1) <= 0 Then
                            errore = errore + 1
                            resp2 = ShowMsg("Възел: " + nudo(Fila) + _
                                            vbCrLf + _
                                            "Брой турбини = 0" + _
                                            vbCrLf + _
                                            " Изпълнението не е възможно.", _
                                            "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните")
                            If resp2 = DialogResult.No Then
                                GoTo Salir
                            End If
                        End If
                        'RPM
                        If ee(jo + 2) <= 0 Then
                            errore = errore + 1
                            resp2 = ShowMsg("Възел: " + nudo(Fila) + _
                                            vbCrLf + _
                                            "Oбороти/мин <= 0" + _
                                            vbCrLf + _
                                            " Изпълнението не е възможно.", _
                                            "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните")
                            If resp2 = DialogResult.No Then
                                GoTo Salir
                            End If
                        End If

                        'QNM, H01, Q02.
                        '----------------
                        '---dia(1)=q01, dia(2)=h01, dia(3)=q02.  
                        If ee(jo + 4 + 9) <= 0 Then
                            errore = errore + 1
                            resp2 = ShowMsg("Възел: " + nudo(Fila) + _
                                            vbCrLf + _
                                            "Номинален напор = 0." + _
                                            vbCrLf + _
                                            " Изпълнението не е възможно.", _
                                            "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните")
                            If resp2 = DialogResult.No Then
                                GoTo Salir
                            End If
                        End If
                        If ee(jo + 4 + 10) <= 0 Then
                            errore = errore + 1
                            resp2 = ShowMsg("Възел: " + nudo(Fila) + _
                                            vbCrLf + _
                                            "Номинален дебит = 0" + _
                                            vbCrLf + _
                                            " Изпълнението не е възможно.", _
                                            "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните")
                            If resp2 = DialogResult.No Then
                                GoTo Salir
                            End If
                        End If
                        If ee(jo + 10) <= 0 Then
                            errore = errore + 1
                            resp2 = ShowMsg("Възел: " + nudo(Fila) + _
                                            vbCrLf + _
                                            "Q с което са изчислени = 0." + _
                                            vbCrLf + _
                                            " Изпълнението не е възможно.", _
                                            "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните")
                            If resp2 = DialogResult.No Then
                                GoTo Salir
                            End If
                        End If

                        '---------------------------------------------------------
                        ' NODO 27: BOMBA QUE VACIA EL DEPOSITO.
                        '==================================
                    Case 27

                        'NP, NÚMERO DE BOMBAS.
                        If ee(jo + 1) <= 0 Then
                            errore = errore + 1
                            resp2 = ShowMsg("Възел: " + nudo(Fila) + _
                                            vbCrLf + _
                                            "Брой турбини = 0" + _
                                            vbCrLf + _
                                            " Изпълнението не е възможно.", _
                                            "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните")
                            If resp2 = DialogResult.No Then
                                GoTo Salir
                            End If
                        End If
                        '---------------------------------------------------------
                        ' NODO 35: VALVULA REGULADORA DE CAUDAL.
                        '=======================================
                    Case 35

                        'h, Hmayor.
                        If ee(jo + 5) <= 0 Then
                            errore = errore + 1
                            resp2 = ShowMsg("Възел: " + nudo(Fila) + _
                                            vbCrLf + _
                                            "Номинален напор <= 0" + _
                                            vbCrLf + _
                                            " Изпълнението не е възможно.", _
                                            "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните")
                            If resp2 = DialogResult.No Then
                                GoTo Salir
                            End If
                        End If
                        'qo, Debito mayor.
                        If ee(jo + 6) <= 0 Then
                            errore = errore + 1
                            resp2 = ShowMsg("Възел: " + nudo(Fila) + _
                                            vbCrLf + _
                                            "Mаксимален дебит <= 0" + _
                                            vbCrLf + _
                                            " Изпълнението не е възможно.", _
                                            "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните")
                            If resp2 = DialogResult.No Then
                                GoTo Salir
                            End If
                        End If

                        '-----------------------------------------------------------------
                        ' NODO 36: PUMPEN STATION METERING.
                        '================================================================
                    Case 36

                        If ee(jo + 1) <= 0 Then
                            errore = errore + 1
                            resp2 = ShowMsg("Възел: " + nudo(Fila) + _
                                            vbCrLf + _
                                            "Дебит на помпената станция <= 0" + _
                                            vbCrLf + _
                                            " Изпълнението не е възможно.", _
                                            "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните")
                            If resp2 = DialogResult.No Then
                                GoTo Salir
                            End If
                        End If
                        '-----------------------------------------------------------------
                        ' NODO 37: CONTROL DISCHARGE NODE
                        '================================================================
                    Case 37
                        If ee(jo + 1) <= 0 Then
                            errore = errore + 1
                            resp2 = ShowMsg("Възел: " + nudo(Fila) + _
                            vbCrLf + _
                            "Q с което са изчислени <= 0" + _
                            vbCrLf + _
                            " Изпълнението не е възможно.", _
                            "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните")
                            If resp2 = DialogResult.No Then
                                GoTo Salir
                            End If
                        End If

                        If ee(jo + 4) <= 0 Then
                            errore = errore + 1
                            resp2 = ShowMsg("Възел: " + nudo(Fila) + _
                                            vbCrLf + _
                                            "Пореден номер на контрония възел <= 0" + _
                                            vbCrLf + _
                                            " Изпълнението не е възможно.", _
                                            "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните")
                            If resp2 = DialogResult.No Then
                                GoTo Salir
                            End If
                        End If

                    ' Node types not listed here, such as 15 to 24 and 34, pass without any check.
                    Case Else
                End Select
            Next Fila

            'SE VERIFICAN LOS TRAMOS.
            '========================================================================

            For Fila = 1 To ctramo
                ' Types 0, 1, 2, 5 and 6 are pipes, checked against the shared cc and dia tables
                ' through indice(Fila). Types 3, 4 and 7 get no check. Any other type is counted
                ' as an error.
                Select Case TTRAMO(Fila)
                    Case 0
                        'TIPO DE TRAMO DE TUBERÍA SIMPLE.
                        '==============================
                        ' LONGI,LONGITUD
                        If longi(Fila) <= 0 Then
                            errore = errore + 1
                            resp2 = ShowMsg("Участък: " + tramo(Fila) + _
                                            vbCrLf + _
                                            "Дължина = 0" + _
                                            vbCrLf + _
                                            " Изпълнението не е възможно.", _
                                                    "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните")
                            If resp2 = DialogResult.No Then
                                GoTo Salir
                            End If
                        End If
                        ' C CC, COEFICIENTE DE RUGOSIDAD.
                        jo = indice(Fila)
                        ' From here jo is the row in cc and dia for this section, no longer a node
                        ' offset.
                        If jo <= 0 Then
                            errore = errore + 1
                            resp2 = ShowMsg("Участък: " + tramo(Fila) + _
                                            vbCrLf + _
                                            "№ на диаметър = 0" + _
                                            vbCrLf + _
                                            " Изпълнението не е възможно.", _
                                                 "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните")
                            'El valor 7 es respuesta no.
                            If resp2 = DialogResult.No Then
                                GoTo Salir
                            End If
                            Exit Select
                        Else
                            ' DIA, DIAMETRO.
                            If cc(jo) <= 0 Then
                                errore = errore + 1
                                resp2 = ShowMsg("Участък: " + tramo(Fila) + _
                                                vbCrLf + _
                                                "Коефицент/Грапавина = 0" + _
                                                vbCrLf + _
                                                " Изпълнението не е възможно.", _
                                                "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните")
                                If resp2 = DialogResult.No Then
                                    GoTo Salir
                                End If
                            End If
                        End If

                        If dia(jo) <= 0 Then
                            errore = errore + 1
                            resp2 = ShowMsg("Участък: " + tramo(Fila) + _
                                            vbCrLf + _
                                            "Диаметър = 0.          " + vbCrLf + _
                                            " Изпълнението не е възможно.", _
                                                    "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните")
                            If resp2 = DialogResult.No Then
                                GoTo Salir
                            End If
                        End If
                    Case 1, 2, 5, 6
                        'TIPOS DE TRAMOS DE TUBERÍA DOBLE.
                        '===============================
                        ' C CC, COEFICIENTE DE RUGOSIDAD.
                        jo = indice(Fila)
                        ' Length is not checked for these section types.
                        If jo <= 0 Then
                            errore = errore + 1
                            resp2 = ShowMsg("Участък: " + tramo(Fila) + _
                                            vbCrLf + _
                                            "№ на диаметър = 0" + _
                                            vbCrLf + _
                                            " Изпълнението не е възможно.", _
                                                    "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните")
                            If resp2 = DialogResult.No Then
                                GoTo Salir
                            End If
                            ' Exit Select skips the coefficient and diameter checks, which would
                            ' index cc and dia with the zero or negative row.
                            Exit Select
                        End If
                        If cc(jo) <= 0 Then
                            errore = errore + 1
                            resp2 = ShowMsg("Участък: " + tramo(Fila) + _
                                            vbCrLf + _
                                            " Коефицент = 0" + _
                                            vbCrLf + _
                                            " Изпълнението не е възможно.", _
                                                    "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните")
                            If resp2 = DialogResult.No Then
                                GoTo Salir
                            End If
                        End If
                        If dia(jo) <= 0 Then
                            errore = errore + 1
                            resp2 = ShowMsg("Участък: " + tramo(Fila) + _
                                            vbCrLf + _
                                            "Диаметър = 0" + _
                                            vbCrLf + _
                                            " Изпълнението не е възможно.", _
                                                    "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните")
                            If resp2 = DialogResult.No Then
                                GoTo Salir
                            End If
                        End If

                    Case 3, 4
                        'TIPOS DE TRAMOS, BOMBA Y VALVULA.

                    Case 7
                        'TIPOS DE TRAMO, TURBINA O CAIDA.
                    Case Else
                        '-----------------------------------------------------------------
                        'VERIFICAR SI HAY TIPOS DE TRAMO QUE NO EXISTEN.
                        '=======================================================================
                        errore = errore + 1
                        resp2 = ShowMsg("Участък: " + tramo(Fila) + _
                                        vbCrLf + _
                                        " Неправилен тип на участък" + _
                                        vbCrLf + _
                                        " Изпълнението не е възможно.", _
                                        "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните")

                        If resp2 = DialogResult.No Then
                            GoTo Salir
                        End If
                End Select
            Next Fila

            ' Reached only when every check has run; a stop through Salir skips this summary.
            If errore > 0 Then
                ShowMsg("Брой грешки в данните = " + CStr(errore), "", ShowMsgImage.Critical, "Грешки")
            End If
        End If
Salir:
        errores = errore
    End Function
    ''' <summary>
    ''' Checks one pump node's data and its fitted curve. It adds to errores through ByRef and
    ''' returns 2 when the user answers No to stop all checking, otherwise 0.
    ''' </summary>
    Public Function checkbom(ByRef errores As Integer, ByVal i As Integer, ByVal jo As Integer) As Short
        '--------------------
        ' COMPROBACION DE LA FORMA DE UNA BOMBA
        ' ----------------------------------
        ' error grave 2
        Dim HCERO As Single
        Dim QMAX As Single
        Dim A As Single
        Dim k1, k2, npuntos, iguales, jo1, jo2 As Integer
        Dim zq(10) As Single, zh(10) As Single

        If ee(jo + 1) <= 0 Then
            errores = errores + 1
            If ShowMsg("Възел: " + nudo(i) + _
                       vbCrLf + _
                       "Брой помпи = 0. Изпълнението не е възможно.", _
                       "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните") = DialogResult.No Then
                checkbom = 2
                Exit Function
            End If
        End If
        ' * ERROR 2b
        If ee(jo + 36) <= 0 Then
            errores = errores + 1
            If ShowMsg("Възел: " + nudo(i) + _
                       vbCrLf + _
                       "Q с което са изчислени = 0" + _
                       vbCrLf + _
                       " Изпълнението не е възможно.", _
                       "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните") = DialogResult.No Then
                checkbom = 2
                Exit Function
            End If
        End If
        ' * ERROR GRAVE NUMERO 5: DOS CAUDALES IGUALES EN LOS DATOS DE LA BOMBA
        iguales = 0
        ' Compares the first three flow points in a cycle: offset 5 with 6, 6 with 7, and 7 with 5
        ' (k2 wraps to 5). Points after the third are not compared. Exact equality is used, so
        ' nearly equal flows pass.
        For k1 = 5 To 7
            k2 = k1 + 1
            If k2 > 7 Then k2 = 5
            If ee(jo + k1) = ee(jo + k2) Then
                iguales = 1
            End If
        Next k1
        ' * ERROR MODERADO NUMERO 6: FORMA CONVEXA DE LA CURVA CAUDAL-ALTURA
        If iguales Then
            errores = errores + 1
            If ShowMsg("Възел: " + nudo(i) + _
                       vbCrLf + _
                       " Еднакви дебити в данните за характериситката на помпата." + _
                       vbCrLf + _
                       " Изпълнението не е възможно.", _
                       "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните") = DialogResult.No Then
                checkbom = 2
                Exit Function
            End If
            checkbom = 0
            Exit Function
        End If
        ' ee(jo + 4) is the number of curve points, rounded to Integer. Flows come from offsets 5
        ' to 4 + npuntos and heads from ten places further on. For example, npuntos = 4 reads flows at 5
        ' to 8 and heads at 15 to 18. npuntos must be at most 10, since zq and zh use indices 1 to 10.
        npuntos = CInt(ee(jo + 4))
        For jo1 = 5 To 4 + npuntos
            jo2 = jo1 - 4
            zq(jo2) = ee(jo + jo1)
            zh(jo2) = ee(jo + jo1 + 10)
        Next jo1
        parabola(zq, zh, HCERO, QMAX, A, npuntos)
        ' A is the Q² coefficient of the fit H = HCERO + QMAX*Q + A*Q². A positive value means the
        ' curve bends upward. If the fit has no unique solution, A can be NaN, and this test then
        ' does not fire.
        If A > 0 Then
            errores = errores + 1
            If ShowMsg("Възел: " + nudo(i) + _
                       vbCrLf + _
                       "Вдлъбната форма на характеристиката на помпата." + _
                       vbCrLf + _
                       " Изпълнението не е възможно.", _
                       "Желаете ли да се провери за други грешки?", ShowMsgImage.Confirm, "Грешка в данните") = DialogResult.No Then
                checkbom = 2
                Exit Function
            End If
        End If
        checkbom = 0
    End Function
    ''' <summary>
    ''' Converts node, section-flow and diameter data to working units in place; rcu undoes it with
    ''' the same offsets and factors. Calls must alternate: running cu twice divides twice. Signs
    ''' and zeros are kept.
    ''' </summary>
    Public Sub cu()
        Dim i As Integer
        Dim ii As Single
        Dim kk, Fila As Integer

        For Fila = 1 To cnudo
            kk = ijoe(Fila)
            Select Case tnudo(Fila)

                Case 8, 9, 11, 12, 35
                    'LOS NUDOS 8, 9, 11, 12, 35.
                    '==========================
                    'qo , Q0  Caudal nominal.
                    ee(kk + 6) = ee(kk + 6) / 1000
                Case 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 32, 48
                    '================================================================
                    ' q01, h01, (qa), (alt) ... q0n, h0n
                    ' c01, d01, e01, f01, g01, h0n
                    '================================================================
                    ' NODOS 13, 14, 32
                    'PASO A M 3/SG Y M.G.A. LAS VARIABLES DIMENSIONADAS EN LITROS/SG.
                    '============================================================
                    ' paso a  litros/sg todas las alturas o niveles(terminan en .1 ó *.1 ó *.
                    '----------------------------------------------------------------------
                    'NP, NUM BOMBAS.
                    '--------------
                    ' q01, h01, ...  mgap, q0n, h0n.
                    ' NOTA: a partir de aquí se pondrán los caudales variables de los de los nudos.
                    '        solo hay un caudal q02 que se refleja en el tramo. 
                    ' dia(1)=q01, dia(2)=h01, dia(3)=q02, dia(4)=np,
                    ' dia(5)=q03, dia(6)=h03, dia(9)=q0n, dia(10)=h0n, 
                    ' (h0 que pasa a ser el mgap).
                    ee(kk + 3) = ee(kk + 3) / 1000

                    ' q01.
                    ' h01.
                    For ii = 5 To ee(kk + 4) + 4
                        'Datos para el caudal variable.
                        '-----------------------------------
                        ee(kk + ii) = ee(kk + ii) / 1000
                        ' With n points in ee(kk + 4), which is left unscaled for these types,
                        ' offsets 5 to 4 + n are divided by 1000 and offsets 25 to 24 + n by 100.
                        ' For example, n = 3 scales offsets 5, 6, 7 and 25, 26, 27. The loop bound
                        ' is read once, at entry.
                        ee(kk + 20 + ii) = ee(kk + 20 + ii) / 100
                    Next ii
                    'dia(i+2)=qmgap, dia(i+11)=hmgap.
                    ee(kk + 36) = ee(kk + 36) / 1000
                    ' Offset 36 is the reference flow that checkbom requires to be positive.
                    ee(kk + 38) = ee(kk + 38) / 1000
                Case 25, 26, 27
                    '===============================================================
                    'NODO 25: numturb,rpm,q01,h01,sndep,Hmax,Hmin,A,dmin,dz01,dmgap,qmgap.
                    'NODO 26: numturb,rpm,q01,h01,sndep,Hmax,Hmin,A,dmin,dz01,dmgap,qmgap.
                    ' NODO 27: numturb,rpm,q01,h01,sndep,Hmax,Hmin,A,dmin.
                    ' DATOS DE LA SALIDA DE LA TUBERÍA.
                    '=================================
                    'NT, N. BOMBAS.
                    ' rpm.
                    ' q01, h01.
                    'Area.
                    'Diámetro mínimo.
                    'dz01, cota del nivel 0.
                    'dmgap, cota del nudo/nivel más bajo.
                    ' A, area equivalente.
                    ee(kk + 3) = ee(kk + 3) / 1000
                    ' For these types, offset 4 is itself a scaled value (divided by 100), unlike
                    ' types 13 to 32, where it holds the point count.
                    ee(kk + 4) = ee(kk + 4) / 100
                    ee(kk + 5) = ee(kk + 5) / 100
                    ee(kk + 10) = ee(kk + 10) / 1000
                    ee(kk + 14) = ee(kk + 14) / 1000
                Case 34
                    '===============================================================
                    ' NODO 34: VALVULA REGULADORE DE CAUDAL.(caudal controlado)
                    '======================================
                    'qo, Q0  Caudal nominal.
                    ee(kk + 1) = ee(kk + 1) / 1000
                Case 36
                    '===============================================================
                    ' NODO 36: PUMPEN STATION METERING.
                    '================================
                    'qo, Q0  Caudal nominal.
                    'Debito en la Est. de bombeo convertido a las unidades de funcionamiento.
                    'Debito en falta.
                    ee(kk + 1) = ee(kk + 1) / 1000
                Case 37
                    '===============================================================
                    'NODO 37: CONTROL DISCHARGE NODE.
                    '================================
                    'Qo, debito a detraer al llegar al nudo de control.
                    'Qs, Debito variable suministrado antes del nudo de control.
                    'n, orden del nudo en el que se controla el caudal.
                    ee(kk + 1) = ee(kk + 1) / 1000
            End Select
        Next Fila

        ' CAUDALES DE LOS TRAMOS.
        For i = 1 To ctramo
            'CAUDAL O DEBITO: L/SG.
            '======================
            qo(i) = qo(i) / 1000
        Next i

        'DIAMETROS DE LOS TRAMOS.
        '========================
        'LITROS/SG
        'NAM, indice_imperial en métricas
        'dia(nam),diámetro.
        For i = 1 To cindice
            ' Only entries 1 to cindice of dia are scaled; entry 0 and entries past cindice are
            ' left as they are.
            dia(i) = dia(i) / 1000
        Next i
    End Sub
    ''' <summary>
    ''' Inverse of cu: every value divided there is multiplied back by the same factor. Because the
    ''' values are Single, a round trip may not restore a value exactly in its last digits.
    ''' </summary>
    Public Sub rcu()
        Dim i As Integer
        Dim ii As Single
        Dim kk, Fila As Integer

        For Fila = 1 To cnudo
            kk = ijoe(Fila)
            Select Case tnudo(Fila)

                Case 8, 9, 11, 12, 35
                    'LOS NUDOS 8, 9, 11, 12, 35.
                    '==========================
                    'qo , Q0  Caudal nominal.
                    ee(kk + 6) = ee(kk + 6) * 1000
                Case 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 32, 48
                    '================================================================
                    ' q01, h01, (qa), (alt) ... q0n, h0n
                    ' c01, d01, e01, f01, g01, h0n
                    '================================================================
                    ' NODOS 13, 14, 32
                    'PASO A M 3/SG Y M.G.A. LAS VARIABLES DIMENSIONADAS EN LITROS/SG.
                    '============================================================
                    ' paso a  litros/sg todas las alturas o niveles(terminan en .1 ó *.1 ó *.
                    '----------------------------------------------------------------------
                    'NP, NUM BOMBAS.
                    '--------------
                    ' q01, h01, ...  mgap, q0n, h0n.
                    ' NOTA: a partir de aquí se pondrán los caudales variables de los de los nudos.
                    '        solo hay un caudal q02 que se refleja en el tramo. 
                    ' dia(1)=q01, dia(2)=h01, dia(3)=q02, dia(4)=np,
                    ' dia(5)=q03, dia(6)=h03, dia(9)=q0n, dia(10)=h0n, 
                    ' (h0 que pasa a ser el mgap).
                    ee(kk + 3) = ee(kk + 3) * 1000
                    ' q01.
                    ' h01.
                    For ii = 5 To ee(kk + 4) + 4
                        'Datos para el caudal variable.
                        '-----------------------------------
                        ee(kk + ii) = ee(kk + ii) * 1000
                        ' Same offsets as in cu: 5 to 4 + n times 1000 and 25 to 24 + n times 100.
                        ' Offset 4 is not changed by cu, so both loops cover the same points.
                        ee(kk + 20 + ii) = ee(kk + 20 + ii) * 100
                    Next ii
                    'dia(i+2)=qmgap, dia(i+11)=hmgap.
                    ee(kk + 36) = ee(kk + 36) * 1000
                    ee(kk + 38) = ee(kk + 38) * 1000
                Case 25, 26, 27
                    '===============================================================
                    'NODO 25: numturb,rpm,q01,h01,sndep,Hmax,Hmin,A,dmin,dz01,dmgap,qmgap.
                    'NODO 26: numturb,rpm,q01,h01,sndep,Hmax,Hmin,A,dmin,dz01,dmgap,qmgap.
                    ' NODO 27: numturb,rpm,q01,h01,sndep,Hmax,Hmin,A,dmin.
                    ' DATOS DE LA SALIDA DE LA TUBERÍA.
                    '=================================
                    'NT, N. BOMBAS.
                    ' rpm.
                    ' q01, h01.
                    'Area.
                    'Diámetro mínimo.
                    'dz01, cota del nivel 0.
                    'dmgap, cota del nudo/nivel más bajo.
                    ' A, area equivalente.
                    ee(kk + 3) = ee(kk + 3) * 1000
                    ee(kk + 4) = ee(kk + 4) * 100
                    ee(kk + 5) = ee(kk + 5) * 100
                    ee(kk + 10) = ee(kk + 10) * 1000
                    ee(kk + 14) = ee(kk + 14) * 1000
                Case 34
                    '===============================================================
                    ' NODO 34: VALVULA REGULADORE DE CAUDAL.(caudal controlado)
                    '======================================
                    'qo, Q0  Caudal nominal.
                    ee(kk + 1) = ee(kk + 1) * 1000
                Case 36
                    '===============================================================
                    ' NODO 36: PUMPEN STATION METERING.
                    '================================
                    'qo, Q0  Caudal nominal.
                    'Debito en la Est. de bombeo convertido a las unidades de funcionamiento.
                    'Debito en falta.
                    ee(kk + 1) = ee(kk + 1) * 1000
                Case 37
                    '===============================================================
                    'NODO 37: CONTROL DISCHARGE NODE.
                    '================================
                    'Qo, debito a detraer al llegar al nudo de control.
                    'Qs, Debito variable suministrado antes del nudo de control.
                    'n, orden del nudo en el que se controla el caudal.
                    ee(kk + 1) = ee(kk + 1) * 1000
            End Select
        Next Fila

        ' CAUDALES DE LOS TRAMOS.
        For i = 1 To ctramo
            'CAUDAL O DEBITO: L/SG.
            '======================
            qo(i) = qo(i) * 1000
        Next i

        'DIAMETROS DE LOS TRAMOS.
        '========================
        'LITROS/SG
        'NAM, indice_imperial en métricas
        'dia(nam),diámetro.
        For i = 1 To cindice
            dia(i) = dia(i) * 1000
        Next i
    End Sub
    ''' <summary>
    ''' Least-squares fit of y = P1 + P2*x + P3*x² to points 1 to n (index 0 unused), solved by
    ''' Cramer's rule on the 3 by 3 normal equations. For example, points (1, 9), (2, 6), (3, 1)
    ''' give P1 = 10, P2 = 0, P3 = -1.
    ''' </summary>
    Public Sub parabola(ByVal x() As Single, ByVal y() As Single, ByRef P1 As Single, ByRef P2 As Single, ByRef P3 As Single, ByVal n As Integer)
        'CALCULO DE LOS COEFICIENTES DE UNA PARABOLA CUADRÁTICA. DESCOMPONE YA SEA
        '----------------------------------------------------------------------
        '                    P3*X2 + P2*X + P1.y = 0                          -
        ' DESDE UN SUMATORIO DE CUATRO GRADOS EN EL PUNTO X DE UNA SERIE DE VALOR X.
        '---------------------------------------------------------------------
        Dim S1 As Double = 0
        Dim S2 As Double = 0
        Dim S3 As Double = 0
        Dim S4 As Double = 0
        Dim S5 As Double
        Dim S6 As Double = 0
        Dim S7 As Double = 0
        Dim S8 As Double = 0
        Dim i As Integer

        For i = 1 To n
            S1 = S1 + x(i)
            S2 = S2 + x(i) ^ 2
            S3 = S3 + x(i) ^ 3
            S4 = S4 + x(i) ^ 4
            S6 = S6 + y(i)
            S7 = S7 + x(i) * y(i)
            S8 = S8 + y(i) * x(i) ^ 2
        Next i
        ' S5 is the determinant of the normal equations. It is 0 when there are fewer than three
        ' distinct x values (including n = 0). The floating-point divisions below then yield
        ' infinity or NaN instead of raising an error.
        S5 = n * S2 * S4 + 2 * S1 * S2 * S3 - S2 ^ 3 - n * S3 ^ 2 - S4 * S1 ^ 2
        P1 = S6 * S2 * S4 + S7 * S3 * S2 + S8 * S1 * S3 - S8 * S2 ^ 2 - S6 * S3 ^ 2 - S1 * S4 * S7
        P1 = P1 / S5
        P2 = n * S7 * S4 + S1 * S8 * S2 + S2 * S6 * S3 - S7 * S2 ^ 2 - n * S3 * S8 - S1 * S4 * S6
        P2 = P2 / S5
        P3 = n * S2 * S8 + S1 * S3 * S6 + S2 * S1 * S7 - S6 * S2 ^ 2 - S7 * S3 * n - S8 * S1 ^ 2
        P3 = P3 / S5
    End Sub
    ''' <summary>
    ''' Least-squares fit of a degree 4 polynomial to points 1 to np of xx and yy. Coefficients go
    ''' to ca(1) (the constant) through ca(5) (the x^4 term), so ca must allow index 5. Arrays
    ''' passed ByVal still share their elements, so the writes reach the caller.
    ''' </summary>
    Public Sub AJUSTE(ByVal np As Short, ByVal xx() As Single, ByVal yy() As Single, ByVal ca() As Single)
        'FIT DES VALEURS X(NP),Y(NP),AVEC MOINDRE(EUX)CARRES A UN
        'SEE DE DEGREE 4.RENVOI DES VALEURS DES CONSTANTES CA(5)
        'JUSQU'A PUISSANCE(N)DANS LA FORMULE.
        'TAILLE MAX: N LES VARIABLES NMAX,NMAXP1,NMAXM5,NMAXP4
        'DOIVENT ÊTRE AVEC NUMÉRO : N SUR N+5, N SUR N+4, 10
        Dim SXI(16), SYX(16), B(25, 25), BI(5), SX As Double
        Dim N, NS, NP1, I, J, K, II As Short

        N = 4
        ' MISE A 0 DES VARIABLES SYX(II) ET BI(II).
        For I = 0 To 2 * N
            SXI(I) = 0.0#
        Next I
        For I = 0 To N
            SYX(I) = 0.0#
        Next I
        ' CALCUL DES SOMMES.
        For K = 1 To np
            For I = 0 To 2 * N
                SXI(I) = SXI(I) + xx(K) ^ I
            Next I
            For I = 0 To N
                SYX(I) = SYX(I) + xx(K) ^ I * yy(K)
            Next I
        Next K
        ' REMPLISSAGE DE LA MATRICE ET DU VECTEUR.
        NS = N + 1
        ' REMPLISSAGE DE LA MATRICE DES ÉQUATIONS NORMALES.
        For I = 1 To NS
            For J = 1 To NS
                ' B(J, I) is the sum of x^(I + J - 2), so the matrix is symmetric; B(1, 1) is the
                ' point count, the same as SXI(0).
                K = J + I - 2
                B(J, I) = SXI(K)
            Next J
            For J = 1 To NS
                K = J - 1
                BI(J) = SYX(K)
            Next J
        Next I
        B(1, 1) = np
        ' ÉLIMINATION PAR GAUSS-JORDAN.
        For K = 1 To NS - 1
            ' Forward elimination without row exchanges. Each pivot B(K, K) must be nonzero, which
            ' at least five distinct x values ensure.
            NP1 = K + 1
            For I = NP1 To NS
                SX = B(I, K) / B(K, K)
                B(I, K) = 0.0#
                For J = NP1 To NS
                    B(I, J) = B(I, J) - SX * B(K, J)
                Next J
                BI(I) = BI(I) - SX * BI(K)
            Next I
        Next K
        ' RÉTROSUBSTITUTION.
        ca(NS) = BI(NS) / B(NS, NS)
        ' Back substitution from ca(5) down to ca(1); only the upper triangle of B is read.
        For II = NS - 1 To 1 Step -1
            SX = 0.0#
            For J = II + 1 To NS
                SX = SX + B(II, J) * ca(J)
            Next J
            ca(II) = (BI(II) - SX) / B(II, II)
        Next II
        Return
    End Sub
    ''' <summary>
    ''' Shows the dialog for solver result code mensaje; codes other than 2 to 8 show nothing. For
    ''' codes 3 and 5, ie must be a valid index into tramo. nud is used only for code 2.
    ''' </summary>
    Public Sub pantalla3(ByVal mensaje As Short, ByVal dimenv As Integer, ByVal envsze As Integer, ByVal ie As Integer, ByVal eps As Single, ByVal DIFMAX As Single, ByVal nud As String)
        'ESCRITURA PARA LOS DISTINTOS MENSAJES DEL SUBPROGRAMA SOLV2.
        Select Case mensaje
            Case 2
                'SE NO FO POSSIBILE L'IMPLEMENTAZIONE DELLA SENTENZA DI CONTINUITA'
                'PER IL NODO (ERRORE GRAVE NUMERO 2).
                ShowMsg("НЕ Е ВЪЗМОЖНО ДА СЕ НАМЕРИ РЕШЕНИЕ." + vbCrLf + _
                        " (НЕКОРЕКТНА СИСТЕМА)." + vbCrLf + vbCrLf + _
                        "НАМЕРЕНО ВЪВ ВЪЗЕЛ " + nud, _
                        "", ShowMsgImage.Critical, "Грешка")
            Case 3, 5
                'LA SOLUCIÓN NO CONVERGE PARA TODOS LOS DIÁMETROS.
                'MIRAR EL TRAMO QUE TIENE EL PROBLEMA. (ERROR POCO GRAVE NUMERO 3)
                'TURBINA NO CONVERGE, VER EL DIÁMETRO FERMO A 0.5 METROS.
                ShowMsg("РЕШЕНИЕТО НЕ ПОСТИГА СХОДИМОСТ." + vbCrLf + vbCrLf + _
                        "Участък " + tramo(ie) + " НЕСХОДИМОСТ.", _
                        "", ShowMsgImage.Critical, "Грешка")
            ' eps and DIFMAX are in working flow units and are multiplied by 1000 for display in
            ' л/с, so eps = 0.001 is shown as 1. maxiter comes from the module, not from a
            ' parameter.
            Case 4
                'SOLUCIÓN NO DE CONVERGENTE,
                'LA TOLERANCIA INSERITA NO SE HA ALCANZADO EN BASE DE
                'ES DECIR, LA SOLUCIÓN ES POCO PRECISA. (ERROR POCO GRAVE NO.4
                ShowMsg("РЕШЕНИЕТО НЕ СХОЖДА ДОСТЪЧНО В " + Str(maxiter) + " ИТЕРАЦИИ." + vbCrLf + vbCrLf + _
                        "ИЗИСКУЕМА ТОЧНОСТ " + _
                        Str(1000 * eps) + " (л/с)  ПОСТИГНАТА ТОЧНОСТ " + Str(1000 * DIFMAX) + " (л/с)", _
                        "", ShowMsgImage.Info, "Предупреждение")
            Case 6
                'LA SOLUCIÓN CONVERGE SIN EXCEDER EL NÚMERO MÁXIMO DE ITERACIONES.
                ShowMsg("НОРМАЛНО ПОСТИГНАТО РЕШЕНИЕ, БЕЗ ДА СЕ ПРЕВИШИ ЗАДАДЕНИЯ ДОПУСТИМ БРОЙ ИТЕРАЦИИ.", _
                        "", ShowMsgImage.Alert, "Нормален край")
            Case 7
                'NO SE HE REALIZADO LA SIMULACIÓN
                ShowMsg("Не се е извършило моделирането.", "", ShowMsgImage.Critical, "Грешка")
            Case 8
                'NEKOTARE CVORURI NECONECTATE.
                ShowMsg("Не всички елементи са свързани.", "", ShowMsgImage.Info, "Предупреждение")
            Case Else
        End Select
    End Sub

End Module
