' Runs the program's main menu window. At load it fills the shared module arrays with label tables
' and a fixed sample network of nine nodes chained by eight pipes. Its menu handlers open the
' other forms once the node and pipe counts and the error checks allow it, while the create, open
' and save entries only show an information box. The state lives in module-level arrays: nodes
' indexed 1 to cnudo, pipes 1 to ctramo, with ijoe and ijo giving offsets into the flat ee and
' per-point arrays, so the load routine must size them before any other handler runs. Several
' entries bracket their work between CU and rcu, and the result entries first require t above
' zero. TablaResTramosArchivo builds a plain-text report in Form10's text box by calling the
' section writers in a fixed order and then walking a route of pipes point by point.
Imports System.IO
Imports System.ComponentModel

Public Class Form1

#Region "Declaraciones del Form1"

    Dim WithEvents worker As New BackgroundWorker
    Private file As StreamWriter
    ''' <summary>
    ''' Put in front of each report line rather than after it, so every += starts a new line and the
    ''' report text opens with a line break.
    ''' </summary>
    Private Newline As String = System.Environment.NewLine

#End Region

#Region "SUBPROGRAMAS DEL FORM1"
    ''' <summary>
    ''' Shows a critical-icon information box in place of creating a file and changes no state;
    ''' MenuItem3, MenuItem4 and MenuItem5 follow the same pattern for opening and saving.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        ShowMsg("Тази безплатна демонстративна версия на ИМХУАСГ не включва създаване на файл" & vbCrLf & vbCrLf & _
                "За придобиване на пълната платена версия можете да се обърнете към:" & vbCrLf & vbCrLf & _
                "проф. д-р. инж. Иван А. Примеров, primerov@mail.example" & vbCrLf & _
                "или" & vbCrLf & _
                "доц. д-р. инж. Петър Б. Образцов, obrazcov@mail.example" & vbCrLf & vbCrLf & _
                "Висше училище за инженерни науки, Примерград" _
                , ShowMsgImage.Critical, "Информация")
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        ShowMsg("Тази безплатна демонстративна версия на ИМХУАСГ не включва отваряне на съществуващ файл" & vbCrLf & vbCrLf & _
                "За придобиване на пълната платена версия можете да се обърнете към:" & vbCrLf & vbCrLf & _
                "проф. д-р. инж. Иван А. Примеров, primerov@mail.example" & vbCrLf & _
                "или" & vbCrLf & _
                "доц. д-р. инж. Петър Б. Образцов, obrazcov@mail.example" & vbCrLf & vbCrLf & _
                "Висше училище за инженерни науки, Примерград" _
                , ShowMsgImage.Critical, "Информация")
    End Sub

    ''' <summary>
    ''' Seeds the shared module state in two passes: first two-node defaults and the label and code
    ''' tables, then a sample network that resizes and overwrites the node, pipe and property
    ''' arrays. The other handlers read these arrays directly, so any array they index must be sized
    ''' here before the form is used.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Int16

        ' These two-node counts only bound the loops just below. nudmax and tramax are set again
        ' from cnudo and ctramo at the end, and the sample's ReDim of nudo and ijoe discards what
        ' these loops wrote, because ReDim without Preserve starts from empty arrays.
        nudmax = 2
        tramax = 2
        cstrmax = 1000

        vacio = -8
        dimen = 32767

        For i = 1 To nudmax
            nudo(i) = ""
        Next
        ' ijoe(i) is node i's offset into the flat ee array: the report code reads node i's values
        ' as ee(ijoe(i) + 1), ee(ijoe(i) + 2) and so on. Filling cnudo + 1 entries also gives the
        ' offset one past the last node, which is what sizes ee.
        For i = 1 To nudmax + 1
            ijoe(i) = i - 1
        Next

        ' Fills rows 1 to 40, but the ReDim to cindice and the array literals further down replace
        ' rmax and rmin entirely, so the sample's values are the ones that remain.
        For i = 1 To 40
            rmax(i) = 10000
            rmin(i) = -10000
        Next

        ' Labels indexed by node type code tnudo; most are padded to 28 characters so the label
        ' column lines up in dnudosi and rnudosi. Codes 38, 39 and 41 to 47 get no entry and stay
        ' Nothing, which the & operator turns into an empty string.
        descn(0) = "ВЪЗЕЛ БЕЗ СЪОРЪЖЕНИЕ        "
        descn(1) = "ВИНДКЕСЕЛ                   "
        descn(2) = "ВОДНА КУЛА                  "
        descn(3) = "ОТКРИТ РЕЗ. ВПУСКАНЕ НА ВОДА"
        descn(4) = "ЗАТВ. РЕЗ. ВПУСКАНЕ НА ВОДА "
        descn(5) = "В. ВПУСК. И ИЗПУСК.НА ВЪЗДУХ"
        descn(6) = "В. ВПУСК. И ЗАДЪРЖ.НА ВЪЗДУХ"
        descn(7) = "ГОЛЯМ РЕЗЕРВ.ИЛИ СВОБ.ИЗТИЧ."
        descn(8) = "ИЗТИЧАНЕ ПРЕЗ ОТВОР/НАСТАВКА"
        descn(9) = "СПИРАТ. КРАН (пред изтичане)"
        descn(10) = "УДАРОУБИВАТЕЛ/УДАРОГАСИТЕЛ  "
        descn(11) = "УДАРОУБИВАТЕЛ(пред изтичане)"
        descn(12) = "УДАРОУБ.+СП.КРАН(пред изт.) "
        descn(13) = "РАБОТЕЩА ПОМПА              "
        descn(14) = "СПИРАЩА ПОМПА+обратна клапа "
        descn(15) = "ПОМПА+ОБРАТНА КЛАПА И БАЙПАС"
        descn(16) = "СП. ПОМПА С ПРОГ.ЗАТВ.ОРГАН "
        descn(17) = "РАБОТЕЩА ПОМПА С ВИНДКЕСЕЛ  "
        descn(18) = "СПИРАЩА ПОМПА С ВИНДКЕСЕЛ   "
        descn(19) = "РАБОТЕЩА ПОМПА С ВОДНА КУЛА "
        descn(20) = "СПИРАЩА ПОМПА С  ВОДНА КУЛА "
        descn(21) = "СП.ПОМПА+ОТКРИТ РЕЗ. ВП.ВОДА"
        descn(22) = "СП.ПОМПА+ЗАТВ.РЕЗ. ВП.ВОДА  "
        descn(23) = "РАБОТЕЩА ПОМПА+УДАРОУБИВАТЕЛ"
        descn(24) = "СПИРАЩА ПОМПА+УДАРОУБИВАТЕЛ "
        descn(25) = "ВЕЦ (затв.на направл.апарат)"
        descn(26) = "ВЕЦ(изключв. на генератора) "
        descn(27) = "ВЕЦ(включване)              "
        descn(28) = "Запазено за други цели      "
        descn(29) = Space(28)
        descn(30) = "Запазено за други цели      "
        descn(31) = Space(29)
        descn(32) = "ВЪТРЕШНА ПОМПА              "
        descn(33) = Space(29)
        descn(34) = "НЕПРОМЕНЯЩА СЕ КОНСУМАЦИЯ   "
        descn(35) = "ИЗТИЧАНЕ С РЕГУЛИРАН ДЕБИТ  "
        descn(36) = "ИЗБОР НА ПОМПИ  (познато Q) "
        descn(37) = "ИЗБОР НА ПОМПИ(непознато Q) "
        descn(40) = "ОТВАРЯНЕ НА КРАН            "
        descn(48) = "ВЪТР. ПОМПА+ПРОГ.ЗАТВ.ОРГАН "

        ' Labels for pipe type codes 0 to 7, the same codes held per pipe in TTRAMO.
        desct(0) = "Тръбопровод"
        desct(1) = "Местно съпротивление"
        desct(2) = "Обратна клапа"
        desct(3) = "Затворен участък"
        desct(4) = "Вътрешна помпа"
        desct(5) = "Редуцираща налягане клапа"
        desct(6) = "Задържаща налягане клапа"
        desct(7) = "Регулиращо устройство"

        ' Values per node type code, on the same indices as descn; codes 38, 39 and 41 to 47 are
        ' left unset here too.
        cdn(0) = 1
        cdn(1) = 36
        cdn(2) = 36
        cdn(3) = 17
        cdn(4) = 13
        cdn(5) = 4
        cdn(6) = 4
        cdn(7) = 1
        cdn(8) = 11
        cdn(9) = 27
        cdn(10) = 6
        cdn(11) = 11
        cdn(12) = 31
        cdn(13) = 67
        cdn(14) = 67
        cdn(15) = 67
        cdn(16) = 67
        cdn(17) = 71
        cdn(18) = 71
        cdn(19) = 71
        cdn(20) = 71
        cdn(21) = 67
        cdn(22) = 67
        cdn(23) = 67
        cdn(24) = 67
        cdn(25) = 21
        cdn(26) = 21
        cdn(27) = 21
        cdn(28) = 0
        cdn(29) = 29
        cdn(30) = 2
        cdn(31) = 0
        cdn(32) = 67
        cdn(33) = 0
        cdn(34) = 1
        cdn(35) = 11
        cdn(36) = 5
        cdn(37) = 5
        ' Form9's rows for type 40 write fields 1 to 4, 7 and 8.
        cdn(40) = 8
        cdn(48) = 67

        inn = 1
        nimpi(1) = 1

        ' Valve names by index 0 to 6. Node data store the valve type one higher than this index,
        ' so the reports subtract 1 before looking it up.
        tvalvula(0) = "Шибър"
        tvalvula(1) = "Бътерфлай"
        tvalvula(2) = "Хидрант"
        tvalvula(3) = "Кран"
        tvalvula(4) = "Сферичен"
        tvalvula(5) = "Сферичен VAG-Armaturen"
        tvalvula(6) = "Игла"

        ' ///////////////
        ' resultados
        ' ///////////
        cnudo = 9
        ' From here on the form builds the sample network: nine nodes, eight pipes, two rows of
        ' pipe properties, and head-loss formula letter M, which generali and dtramosi print as
        ' Manning.
        ctramo = 8
        cindice = 2
        formula = "M"

        ' ReDim without Preserve leaves each node array zeroed or Nothing, so in the sample every
        ' tnudo is 0 and every zn is 0: the reports show each node as type 0 with the first descn
        ' label and elevation 0.
        ReDim hn(cnudo)
        ReDim tnudo(cnudo)
        ReDim nudo(cnudo)
        ReDim zn(cnudo)
        ReDim qn(cnudo)
        ReDim qvmaxn(cnudo)
        ReDim vmaxn(cnudo)
        ReDim vvacn(cnudo)
        ' Offsets rebuilt for nine nodes: ijoe(1) = 0 through ijoe(9) = 8 and ijoe(10) = 9, which
        ' gives each node a single ee slot in the sample.
        ReDim ijoe(cnudo + 1)
        For i = 1 To cnudo + 1
            ijoe(i) = i - 1

        Next

        ' Sized from the offset one past the last node, so ijoe must be filled first; here
        ' ijoe(10) = 9 gives ee indices 0 to 9.
        ReDim ee(ijoe(cnudo + 1))
        ReDim acor(ctramo)
        ' ijo(k) is pipe k's offset into the per-point arrays Z, hmax, hmin, vmax and qvmax read
        ' by the reports; this ReDim leaves it zeroed.
        ReDim ijo(ctramo + 1)
        ' nudos(k, 1) is pipe k's start node and nudos(k, 2) its end node; the reports treat a
        ' positive route entry as running from column 1 to column 2 and a negative one the other
        ' way.
        ReDim nudos(ctramo, 2)

        ' The sample is a single chain: pipe k joins node k to node k + 1, so nodes 1 and 9 are
        ' the only ends with one pipe.
        nudos(1, 1) = 1
        nudos(1, 2) = 2

        nudos(2, 1) = 2
        nudos(2, 2) = 3


        nudos(3, 1) = 3
        nudos(3, 2) = 4

        nudos(4, 1) = 4
        nudos(4, 2) = 5


        nudos(5, 1) = 5
        nudos(5, 2) = 6

        nudos(6, 1) = 6
        nudos(6, 2) = 7


        nudos(7, 1) = 7
        nudos(7, 2) = 8

        nudos(8, 1) = 8
        nudos(8, 2) = 9

        ReDim longi(ctramo)
        ' An array literal replaces the ReDim'd array and sets its length; element 0 is a
        ' placeholder so that pipe k reads longi(k). The eight lengths add up to 13280 m.
        longi = {0, 1280, 2600, 1200, 3500, 2600, 1200, 600, 300}

        ReDim indice(ctramo)
        ' Property row of dia, cc and a used by each pipe: pipes 1 to 5 use row 1, pipes 6 to 8
        ' use row 2.
        indice = {0, 1, 1, 1, 1, 1, 2, 2, 2}

        ' puntos
        ReDim puntos(ctramo)

        ' caudales
        ReDim qo(ctramo)

        ' Same value for all eight pipes; dtramosi prints qo(k) in its flow column.
        qo = {0, 280.26, 280.26, 280.26, 280.26, 280.26, 280.26, 280.26, 280.26}


        ReDim rtr(ctramo)
        ReDim perd(ctramo)
        ReDim tramo(ctramo)
        ' Pipe names padded to eight characters; the reports either trim them or right-align them
        ' in 19-character fields.
        tramo = {"", "1       ", "2       ", "3       ", "4       ", "5       ", "6       ", "7       ", "8       "}
        ' Node names in the same style; the ReDim above left them Nothing.
        nudo = {"", "1       ", "2       ", "3       ", "4       ", "5       ", "6       ", "7       ", "8       ", "9       "}

        ' After this ReDim every pipe type is 0, so dtramosi prints each sample pipe through its
        ' type 0 branch.
        ReDim TTRAMO(ctramo), zca(ctramo), za(ctramo, 10), mza(ctramo, 10)

        ' Sized to cindice, but the literals below replace dia, cc, rmax and rmin with five
        ' elements each (0 to 4) and a with three (0 to 2); only rows 1 and 2 are read while
        ' cindice is 2.
        ReDim dia(cindice), cc(cindice), a(cindice), rmax(cindice), rmin(cindice)

        dia = {0, 743.7, 532.6, 500, 465.6}
        cc = {0, 0.009, 0.009, 0.009, 0.009}

        a = {0, 420, 1000}

        rmax = {0, 10000, 10000, 10000, 10000}

        rmin = {0, -10000, -10000, -10000, -10000}


        ' Replaces the two-node defaults set at the start with the sample counts.
        nudmax = cnudo
        tramax = ctramo
        ' Cuts cindice back to the rows before the first row whose dia, cc and a are all zero. In
        ' the sample neither row 1 nor row 2 is zero, so the loop ends with i = 3 and cindice
        ' stays 2; if row 2 were all zero the loop would exit at i = 2 and cindice would become 1.
        For i = 1 To cindice
            If dia(i) = 0 And cc(i) = 0 And a(i) = 0 Then

                Exit For
            End If
        Next
        cindice = i - 1

        nimpi(1) = 1

    End Sub

    ''' <summary>
    ''' End stops the process at once; form closing events are not raised on the way out.
    ''' </summary>
    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        End

    End Sub

    ''' <summary>
    ''' Opens Form2 without blocking. The checks run from general to specific: no nodes and no
    ''' pipes, then no pipes, then errores(), where a True result stops here. A zero node count on
    ''' its own is not checked by this entry.
    ''' </summary>
    Private Sub MenuItem17_Click(sender As Object, e As EventArgs) Handles MenuItem17.Click
        If cnudo <= 0 And ctramo <= 0 Then
            ShowMsg("   Няма въведени данни." & vbCrLf & _
                   "   Изпълнението не е възможно.", ShowMsgImage.Critical, "Грешка в данните")
            Return
        End If
        If ctramo <= 0 Then
            ShowMsg(" Няма данни за участъците." & vbCrLf & _
                   " Изпълнението не е възможно..   ", ShowMsgImage.Critical, "Грешка в данните")
            Return
        End If

        If errores() Then
            Return
        End If

        Dim v As New Form2

        v.Show()


    End Sub
    ''' <summary>
    ''' Needs nodes rather than pipes. Form3 is shown modeless, so DErrorCH(0, flag) runs straight
    ''' after Show returns, while Form3 is open, and flag is not read afterwards.
    ''' </summary>
    Private Sub MenuItem11_Click(sender As Object, e As EventArgs) Handles MenuItem11.Click
        If cnudo <= 0 And ctramo <= 0 Then

            ShowMsg("   Няма въведени данни." & vbCrLf & _
                  "   Изпълнението не е възможно.", ShowMsgImage.Critical, "Грешка в данните")
            Return
        End If
        If cnudo <= 0 Then

            ShowMsg(" Няма данни за възлите." & vbCrLf & _
                   " Изпълнението не е възможно..   ", ShowMsgImage.Critical, "Грешка в данните")
            Return
        End If
        Dim v As New Form3
        v.Show()

        Dim flag As Int16 = 0

        DErrorCH(0, flag)


    End Sub

    ''' <summary>
    ''' Pipe-side counterpart of MenuItem11: it needs pipes, opens Form4 modeless, then calls
    ''' DErrorCH with mode 0.
    ''' </summary>
    Private Sub MenuItem12_Click(sender As Object, e As EventArgs) Handles MenuItem12.Click
        If cnudo <= 0 And ctramo <= 0 Then
            ShowMsg("   Няма въведени данни." & vbCrLf & _
                   "   Изпълнението не е възможно.", ShowMsgImage.Critical, "Грешка в данните")
            Return
        End If
        If ctramo <= 0 Then
            ShowMsg(" Няма данни за участъците." & vbCrLf & _
                   " Изпълнението не е възможно..   ", ShowMsgImage.Critical, "Грешка в данните")
            Return
        End If


        Dim v As New Form4

        v.Show()
        Dim flag As Int16 = 0

        DErrorCH(0, flag)
    End Sub
    ''' <summary>
    ''' Guarded only by errores(); the empty-count checks made by the other entries are not made
    ''' before Form5 opens.
    ''' </summary>
    Private Sub MenuItem18_Click(sender As Object, e As EventArgs) Handles MenuItem18.Click

        If errores() Then
            Exit Sub
        End If

        Dim v As New Form5


        v.Show()
    End Sub
    Private Sub MenuItem4_Click(sender As Object, e As EventArgs) Handles MenuItem4.Click
        ShowMsg("Тази безплатна демонстративна версия на ИМХУАСГ не включва записване на файл" & vbCrLf & vbCrLf & _
                "За придобиване на пълната платена версия можете да се обърнете към:" & vbCrLf & vbCrLf & _
                "проф. д-р. инж. Иван А. Примеров, primerov@mail.example" & vbCrLf & _
                "или" & vbCrLf & _
                "доц. д-р. инж. Петър Б. Образцов, obrazcov@mail.example" & vbCrLf & vbCrLf & _
                "Висше училище за инженерни науки, Примерград" _
                , ShowMsgImage.Critical, "Информация")
    End Sub
    ''' <summary>
    ''' All three count checks here use the Alert icon. The calls run in a fixed order: CU, calpre1,
    ''' then DErrorCH in mode 1, after which a nonzero flag opens Form6. Form6 is modal, so rcu runs
    ''' only after the dialog closes; with flag still 0 rcu runs at once.
    ''' </summary>
    Private Sub MenuItem14_Click(sender As Object, e As EventArgs) Handles MenuItem14.Click

        If cnudo <= 0 And ctramo <= 0 Then
            ShowMsg("   Няма въведени данни." & vbCrLf & _
                   "   Изпълнението не е възможно.", ShowMsgImage.Alert, "Грешка в данните")
            Return
        End If

        If cnudo <= 0 Then
            ShowMsg(" Няма данни за възлите." & vbCrLf & _
                 " Изпълнението не е възможно..   ", ShowMsgImage.Alert, "Грешка в данните")
            Return
        End If
        If ctramo <= 0 Then
            ShowMsg(" Няма данни за участъците." & vbCrLf & _
                   " Изпълнението не е възможно..   ", ShowMsgImage.Alert, "Грешка в данните")
            Return
        End If
        CU()
        calpre1()
        Dim flag As Int16
        DErrorCH(1, flag)
        If flag Then
            Dim v As New Form6

            v.ShowDialog(Me)
        End If
        rcu()


    End Sub
    ''' <summary>
    ''' Needs t above zero. Form7 is created before CU but shown after it, so its Load handler,
    ''' raised during Show, runs between CU and rcu. Show does not wait for the form to close, so
    ''' rcu runs right after the form appears. caso is set to 2 here and to 1 in MenuItem20.
    ''' </summary>
    Private Sub MenuItem21_Click(sender As Object, e As EventArgs) Handles MenuItem21.Click
        If t > 0 Then
            caso = 2
            Dim v As New Form7

            CU()
            v.Show()
            rcu()
        Else
            ShowMsg("Трябва първо да се изпълни моделирането.", ShowMsgImage.Alert, "Грешка")
            Return
        End If

    End Sub
    ''' <summary>
    ''' Builds the route results report in Form10. A nonzero NTramo reports that one pipe in its own
    ''' direction; 0 reports the route held in lista, whose entries are signed pipe numbers. Text is
    ''' appended to whatever Form10 already holds, and both tables print one row per computation
    ''' point along the route.
    ''' </summary>
    Sub TablaResTramosArchivo(ByVal NTramo As Integer)
        Dim acumlong, metraje, presopt As Single
        Dim nudoi, nudof, its As Integer

        ' GENERAL

        Dim h1(cnudo) As Single


        ' The input and result sections are written first in this order. CalcularHo then runs
        ' between CU and rcu with h1 (indices 0 to cnudo), which the tables below read as a head
        ' value per node.
        generali()
        dnudosi()
        dtramosi()
        dnudose()
        rnudosi()
        rnudose()
        CU()
        CalcularHo(cnudo, ctramo, h1)
        rcu()

        Dim i, j, iej, ini, lin, nup, k, p As Integer
        Dim ruta As New List(Of Integer)

        ' Each += rebuilds the whole text box string, and nothing here clears it, so running the
        ' report twice leaves both copies in the box.
        Form10.TextBox1.Text += Newline & ""
        Form10.TextBox1.Text += Newline & ""
        Form10.TextBox1.Text += Newline & "--------------------------------------------------------------------------------------------------------------"
        Form10.TextBox1.Text += Newline & "РЕЗУЛТАТИ ЗА УЧАСТЪЦИТЕ:       БРОЙ УЧАСТЪЦИ: " & Format(ctramo, "######")
        Form10.TextBox1.Text += Newline & "--------------------------------------------------------------------------------------------------------------"

        ' A nonzero NTramo counts as True. The single-pipe branch jumps past the route heading;
        ' the nudoi and nudof set here are overwritten inside the loops.
        If NTramo Then
            lin = puntos(NTramo)
            ini = NTramo
            nup = NTramo
            nudoi = nudos(NTramo, 1)
            nudof = nudos(NTramo, 2)
            ruta.Add(NTramo)
            GoTo titulo
        Else
            lin = 0

            For Each j In lista

                lin = lin + puntos(Math.Abs(j))

            Next

            ' The sum counts each junction twice, once in each pipe, so Count - 1 is taken off:
            ' two pipes of 5 and 4 points give 9 - 2 + 1 = 8 distinct points.
            lin = lin - lista.Count + 1

            ' First and last entries are read directly, so lista must hold at least one pipe. The
            ' heading's start node is column 1 of the first pipe if it is positive and column 2 if
            ' negative; the end node is column 2 of the last pipe if positive and column 1 if
            ' negative. For lista = {3, -5} that is nudos(3, 1) to nudos(5, 1).
            ini = lista.First.Value
            nup = lista.Last.Value
            ruta.AddRange(lista)

            Form10.TextBox1.Text += Newline & "Резултати за последователност участъци от " & RTrim(LTrim(tramo(Math.Abs(ini)))) _
                                 & " до " & RTrim(LTrim(tramo(Math.Abs(nup)))) & " (от възел " _
                          & RTrim(LTrim(nudo(nudos(Math.Abs(ini), If(ini > 0, 1, 2))))) & " до възел " & RTrim(LTrim(nudo(nudos(Math.Abs(nup), If(nup > 0, 2, 1))))) & ")"
        End If


' First table: elevation and heads as absolute values, with no unit row, under a heading about
' building an Excel chart.
titulo: '------------------------------------------
        Form10.TextBox1.Text += Newline & ""
        Form10.TextBox1.Text += Newline & "За получаване на Excel графика"
        Form10.TextBox1.Text += Newline & " Метраж    Кота       Hо     H макс.     H мин.  "

        ' Running distance along the whole route, not reset per pipe, advanced by one spacing
        ' after each printed row.
        metraje = 0

        ' These loops follow the route: NTramo alone, or the entries of lista in order. A negative
        ' entry runs its pipe from its end node, so its points are taken in reverse.
        For Each k In ruta
            iej = Math.Abs(k)

            nudoi = nudos(iej, If(k > 0, 1, 2))
            nudof = nudos(iej, If(k > 0, 2, 1))

            ' A pipe with a single point has no spacing; setting both steps to 0 avoids dividing
            ' by puntos - 1 = 0.
            If puntos(iej) = 1 Then
                acumlong = 0
                presopt = 0

            Else
                ' Spacing and head drop per step: a 1280 m pipe with 5 points gives 320 m, and
                ' node heads of 100 and 92 give a drop of 2 per step.
                acumlong = longi(iej) / (puntos(iej) - 1)
                presopt = (h1(nudoi) - h1(nudof)) / (puntos(iej) - 1)
            End If

            ' The final route entry prints all its points; the other entries stop one short, so
            ' the point at each junction is printed once, as the first point of the next pipe.
            If k = nup Then
                its = puntos(iej)
            Else
                its = puntos(iej) - 1
            End If

            ' Point i of pipe iej is element ijo(iej) + i of Z, hmax, hmin, vmax and qvmax (p, counted
            ' from the pipe's end node on a negative entry).
            j = ijo(iej)

            For i = 1 To its
                ' Forward entries count up from j + 1, reversed ones count down from j +
                ' puntos(iej). With j = 10 and 5 points a negative entry prints p = 15, 14, 13,
                ' 12, and a fifth row at 11 only when it is the final entry.
                p = If(k > 0, j + i, j + puntos(iej) + 1 - i)

                ' The Hо column is not a stored value but a straight line between the two node
                ' heads: with a start head of 100 and a step of 2, the third row (i = 3) shows 96.
                Form10.TextBox1.Text += Newline & Format(metraje, "######0").PadLeft(7) & Space(2) & _
                      Format(Z(p), "###0.00").PadLeft(7) & Space(2) & _
                      Format(h1(nudoi) - presopt * (i - 1), "###0.00").PadLeft(7) & Space(3) & _
                      Format(hmax(p), "###0.00").PadLeft(7) & Space(4) & _
                      Format(hmin(p), "###0.00").PadLeft(7)


                metraje = metraje + acumlong

            Next

        Next


        ' The second table walks the route exactly as the first; the two loops repeat the same
        ' setup, so a change to the indexing has to be made in both.
        Form10.TextBox1.Text += Newline & ""
        Form10.TextBox1.Text += Newline & ""
        Form10.TextBox1.Text += Newline & " Метраж    Кота      Hо     H макс.   H мин.  Обем на разк.  Дебит разк."
        Form10.TextBox1.Text += Newline & "   (м)      (м)      (м)       (м)     (м)        (м3)          (л/с)"
        Form10.TextBox1.Text += Newline & "________________________________________________________________________"


        metraje = 0

        For Each k In ruta
            iej = Math.Abs(k)

            nudoi = nudos(iej, If(k > 0, 1, 2))
            nudof = nudos(iej, If(k > 0, 2, 1))

            If puntos(iej) = 1 Then
                acumlong = 0
                presopt = 0

            Else
                acumlong = longi(iej) / (puntos(iej) - 1)
                presopt = (h1(nudoi) - h1(nudof)) / (puntos(iej) - 1)
            End If

            If k = nup Then
                its = puntos(iej)
            Else
                its = puntos(iej) - 1
            End If

            j = ijo(iej)

            For i = 1 To its
                p = If(k > 0, j + i, j + puntos(iej) + 1 - i)
                ' Each head column here has the point's elevation Z(p) subtracted, giving values
                ' above ground: hmax 130 at Z 100 prints 30. vmax and qvmax are printed as stored.
                Form10.TextBox1.Text += Newline & Format(metraje, "######0").PadLeft(7) & Space(2) & _
                                              Format(Z(p), "###0.00").PadLeft(7) & Space(2) & _
                                              Format(h1(nudoi) - presopt * (i - 1) - Z(p), "###0.00").PadLeft(7) & Space(2) & _
                                              Format(hmax(p) - Z(p), "###0.00").PadLeft(7) & Space(2) & _
                                              Format(hmin(p) - Z(p), "###0.00").PadLeft(7) & Space(4) & _
                                              Format(vmax(p), "###0.00").PadLeft(7) & Space(7) & _
                                              Format(qvmax(p), "###0.00").PadLeft(7)


                metraje = metraje + acumlong

            Next

        Next

        ' Shown modeless through the default instance, the same one whose text box received all
        ' the lines above.
        Form10.Show()
    End Sub
    Private Sub MenuItem22_Click(sender As Object, e As EventArgs)
        If t > 0 Then
            caso = 1
            Dim v As New Form7
            CU()
            v.Show()
            rcu()

        Else
            ShowMsg("Трябва първо да се изпълни моделирането.", ShowMsgImage.Alert, "Грешка")
            Return

        End If

    End Sub
    Private Sub MenuItem23_Click(sender As Object, e As EventArgs)

    End Sub
    Private Sub MenuItem5_Click(sender As Object, e As EventArgs) Handles MenuItem5.Click
        ShowMsg("Тази безплатна демонстративна версия на ИМХУАСГ не включва записване на файл" & vbCrLf & vbCrLf & _
                "За придобиване на пълната платена версия можете да се обърнете към:" & vbCrLf & vbCrLf & _
                "проф. д-р. инж. Иван А. Примеров, primerov@mail.example" & vbCrLf & _
                "или" & vbCrLf & _
                "доц. д-р. инж. Петър Б. Образцов, obrazcov@mail.example" & vbCrLf & vbCrLf & _
                "Висше училище за инженерни науки, Примерград" _
                , ShowMsgImage.Critical, "Информация")
    End Sub
    Private Sub MenuItem8_Click(sender As Object, e As EventArgs) Handles MenuItem8.Click
        Dim v As New Form9
        v.Show()
    End Sub

    Private Sub MenuItem9_Click(sender As Object, e As EventArgs) Handles MenuItem9.Click
        ' Form9 and Form11 get a new instance on each click, while MenuItem25 below shows the
        ' default Form12 instance, so repeated clicks reuse one Form12.
        Dim v As New Form11
        v.Show()
    End Sub

    Private Sub MenuItem25_Click(sender As Object, e As EventArgs) Handles MenuItem25.Click
        Form12.Show()
    End Sub

    Private Sub MenuItem24_Click(sender As Object, e As EventArgs)
    End Sub
    ''' <summary>
    ''' Writes the general-data section from the project strings; the formula letter H, M or D picks
    ''' the name of the head-loss formula, and any other letter prints no formula line.
    ''' </summary>
    Sub generali()

        Form10.TextBox1.Text += Newline & "ОБЩИ ДАННИ"
        Form10.TextBox1.Text += Newline & "ФАЙЛ:          " & Nombre
        Form10.TextBox1.Text += Newline & "ПРОЕКТАНТ:     " & proy1
        Form10.TextBox1.Text += Newline & "ПРОЕКТ:        " & proy2
        Form10.TextBox1.Text += Newline & "ВАРИАНТ:       " & varia
        Form10.TextBox1.Text += Newline & "ДАТА:          " & fecha
        Form10.TextBox1.Text += Newline & "ЗАБЕЛЕЖКА:     " & obser
        Form10.TextBox1.Text += Newline & "Брой възли: " & Format(cnudo, "####0") & _
                               "  Брой участъци: " & Format(ctramo, "####0")
        Select Case formula
            Case "H"
                Form10.TextBox1.Text += Newline & "Формула за загуби на напор:    Хазен-Уилямс"
            Case "M"
                Form10.TextBox1.Text += Newline & "Формула за загуби на напор:    Манинг"
            Case "D"
                Form10.TextBox1.Text += Newline & "Формула за загуби на напор:    Дарси-Вайсбах"
        End Select

    End Sub

    ''' <summary>
    ''' One row per node. Each column uses Strings.Right(Space(n) &amp; value, n): padding on the
    ''' left and keeping the last n characters right-aligns the value and cuts a longer one from the
    ''' left, so a 21-character name in the 19-wide field loses its first two characters. Types 7
    ''' and 34 add a value taken from the node's first ee slot.
    ''' </summary>
    Public Sub dnudosi()
        '******************************* INPUTS
        ' DATOS PARA LOS NUDOS
        ' /////////////////////
        Dim i, j As Integer
        '--------------------------
        Form10.TextBox1.Text += Newline & ""
        Form10.TextBox1.Text += Newline & "-----------------------------------------------------------------------------------------------"

        Form10.TextBox1.Text += Newline & "ДАННИ ЗА ВЪЗЛИТЕ:       БРОЙ ВЪЗЛИ: " & Format(cnudo, "######")
        Form10.TextBox1.Text += Newline & "-----------------------------------------------------------------------------------------------"
        Form10.TextBox1.Text += Newline & "  №            В Ъ З Е Л  Т И П      О П И С А Н И Е              КОТА"
        Form10.TextBox1.Text += Newline & "           " & Space(52) & "   (м)  "
        Form10.TextBox1.Text += Newline & "-----------------------------------------------------------------------------------------------"

        For i = 1 To cnudo
            ' Node i's block in ee starts after this offset, so ee(j + 1) is its first slot.
            j = ijoe(i)

            Select Case tnudo(i)
                Case 7
                    Form10.TextBox1.Text += Newline & Strings.Right(Space(5) & Format(i, "d"), 5) & _
                           Strings.Right(Space(19) & nudo(i), 19) & _
                           Strings.Right(Space(6) & Format(tnudo(i), "d"), 6) & _
                           Space(4) & descn(tnudo(i)) & _
                           Strings.Right(Space(8) & Format(zn(i), "####.#0"), 8) & _
                         "  Cota niv.agua: " & Format(ee(j + 1), "####.#0") & " м"

                Case 34
                    Form10.TextBox1.Text += Newline & Strings.Right(Space(5) & Format(i, "d"), 5) & _
                           Strings.Right(Space(19) & nudo(i), 19) & _
                           Strings.Right(Space(6) & Format(tnudo(i), "d"), 6) & _
                           Space(4) & descn(tnudo(i)) & _
                           Strings.Right(Space(8) & Format(zn(i), "####.#0"), 8) & _
                           "  Consumo fijo: " & Format(ee(j + 1), "####.#0") & "  л/с"

                Case Else
                    Form10.TextBox1.Text += Newline & Strings.Right(Space(5) & Format(i, "d"), 5) & _
                          Strings.Right(Space(19) & nudo(i), 19) & _
                          Strings.Right(Space(6) & Format(tnudo(i), "d"), 6) & _
                          Space(4) & descn(tnudo(i)) & _
                          Strings.Right(Space(8) & Format(zn(i), "####.#0"), 8)
            End Select

        Next

    End Sub
    ''' <summary>
    ''' One results row per node, with heads taken from the computation point where the node meets
    ''' the first pipe found for it. Heads are shown relative to the node's elevation, and qvmaxn is
    ''' multiplied by 1000 for its column.
    ''' </summary>
    Public Sub rnudosi()

        '******************************* INPUTS
        ' DATOS PARA LOS NUDOS
        ' /////////////////////
        Dim hmax1, hmin1 As Single
        Dim i, j, k As Integer
        '--------------------------
        Form10.TextBox1.Text += Newline & ""
        Form10.TextBox1.Text += Newline & "------------------------------------------------------------------------------------------------------------------"

        Form10.TextBox1.Text += Newline & "РЕЗУЛТАТИ ЗА ВЪЗЛИТЕ:       БРОЙ ВЪЗЛИ: " & Format(cnudo, "######")
        Form10.TextBox1.Text += Newline & "------------------------------------------------------------------------------------------------------------------"
        Form10.TextBox1.Text += Newline & "  №            В Ъ З Е Л  Т И П      О П И С А Н И Е              КОТА   H макс. H мин.   Обем разк.   Дебит разк."
        Form10.TextBox1.Text += Newline & "                                                                   (м)    (м)     (м)        (м3)         (л/с)"
        Form10.TextBox1.Text += Newline & "------------------------------------------------------------------------------------------------------------------"



        For i = 1 To cnudo

            k = 0
            ' Finds the lowest-numbered pipe that starts or ends at node i; k is incremented
            ' before the test, so pipe 1 is the first checked. A node that no pipe touches makes k
            ' run past the last row of nudos, and the lookup throws IndexOutOfRangeException.
            Do
                k = k + 1
            Loop Until nudos(k, 1) = i Or nudos(k, 2) = i
            j = ijo(k)

            ' At a pipe's start node the node's value is the pipe's first point, j + 1; at its end
            ' node it is the last point, j + puntos(k). In the sample chain node 2 is found on
            ' pipe 1 first, so it reads pipe 1's last point rather than pipe 2's first.
            If nudos(k, 1) = i Then
                hmax1 = hmax(j + 1)
                hmin1 = hmin(j + 1)
            Else

                hmax1 = hmax(j + puntos(k))
                hmin1 = hmin(j + puntos(k))

            End If

            Form10.TextBox1.Text += Newline & Strings.Right(Space(5) & Format(i, "d"), 5) & _
                                      Strings.Right(Space(19) & nudo(i), 19) & _
                                      Strings.Right(Space(6) & Format(tnudo(i), "d"), 6) & _
                                      Space(4) & descn(tnudo(i)) & _
                                      Strings.Right(Space(8) & Format(zn(i), "####.#0"), 8) & _
                                       Strings.Right(Space(10) & Format(hmax1 - zn(i), "####.#0"), 10) & _
                                        Strings.Right(Space(8) & Format(hmin1 - zn(i), "####.#0"), 8) & _
                                                Strings.Right(Space(9) & Format(vmaxn(i), "####.#0"), 9) & _
                                                Strings.Right(Space(12) & Format(qvmaxn(i) * 1000, "####.#0"), 12)


        Next

    End Sub

    ''' <summary>
    ''' One row per pipe: names of the pipe and its two nodes, then columns chosen by pipe type. The
    ''' local dia shadows the module array of the same name, so the array has to be reached as
    ''' Module1.dia, while the local holds the value for this pipe's row.
    ''' </summary>
    Public Sub dtramosi()

        '******************************* INPUTS
        ' DATOS PARA LAS TUBERIAS
        ' ////////////////////////
        Dim i, j As Integer
        Dim k As Integer
        Dim ind As Int16
        Dim lin As String
        Dim dia, coef As Single

        Form10.TextBox1.Text += Newline & ""
        Form10.TextBox1.Text += Newline & "----------------------------------------------------------------------------------------------------------------------"
        Form10.TextBox1.Text += Newline & "ДАННИ ЗА УЧАСТЪЦИТЕ:       БРОЙ УЧАСТЪЦИ: " & Format(ctramo, "######")
        Form10.TextBox1.Text += Newline & "----------------------------------------------------------------------------------------------------------------------"
        Form10.TextBox1.Text += Newline & "  №              УЧАСТЪК  Т И П                    В Ъ З Л И            ДЪЛЖИНА  ДИАМ.   ДЕБИТ   СКОР.ВЪЛНА  КОЕФ.ЗАГ."
        ' Unit row for the coefficient column; D and an empty letter share the roughness heading,
        ' and any other letter prints no unit row.
        Select Case formula
            Case "H"
                Form10.TextBox1.Text += Newline & "                                         Начален       -    Краен         (м)    (мм)    (л/с)     (м/s)   C на Хаз.-Уйл."
            Case "M"
                Form10.TextBox1.Text += Newline & "                                         Начален       -    Краен         (м)    (мм)    (л/с)     (м/s)   n на Манинг   "
            Case "D", ""
                Form10.TextBox1.Text += Newline & "                                         Начален       -    Краен         (м)    (мм)    (л/с)     (м/s)   Грапавина(мм) "
        End Select




        Form10.TextBox1.Text += Newline & "----------------------------------------------------------------------------------------------------------------------"
        Dim datos1 As String = ""


        For i = 1 To ctramo

            k = nudos(i, 1)
            j = nudos(i, 2)
            ind = indice(i)
            dia = Module1.dia(ind)
            coef = cc(ind)

            lin = Strings.Right(Space(5) & Format(i, "d"), 5) & _
                Strings.Right(Space(19) & tramo(i), 19) & _
            Strings.Right(Space(6) & Format(TTRAMO(i), "d"), 6) & _
            Strings.Right(Space(19) & nudo(k), 19) & _
            Strings.Right(Space(19) & nudo(j), 19)

            ' Type 0 prints length, diameter, flow, the row's a value and the coefficient; types
            ' 1, 2, 5 and 6 print the row number and its diameter; type 3 prints nothing more;
            ' type 4 refers to its start node's data.
            Select Case TTRAMO(i)

                ' The three formula branches differ only in how the coefficient is formatted: H
                ' gives a whole number of at least three digits, M four decimals (0.009 prints
                ' 0.0090), D five decimals.
                Case 0
                    Select Case formula
                        Case "H"
                            datos1 = Strings.Right(Space(11) & Format(longi(i), "####0.00"), 11) & _
                                     Strings.Right(Space(7) & Format(dia, "###0.0"), 7) & _
                                     Strings.Right(Space(10) & Format(qo(i), "####0.00"), 10) & _
                                     Strings.Right(Space(9) & Format(a(ind), "####0.00"), 9) & _
                                     Strings.Right(Space(9) & Format(coef, "####000"), 11)
                        Case "M"
                            datos1 = Strings.Right(Space(11) & Format(longi(i), "####0.00"), 11) & _
                                     Strings.Right(Space(7) & Format(dia, "###0.0"), 7) & _
                                     Strings.Right(Space(10) & Format(qo(i), "####0.00"), 10) & _
                                     Strings.Right(Space(9) & Format(a(ind), "####0.00"), 9) & _
                                     Strings.Right(Space(9) & Format(coef, "##0.0000"), 11)
                        Case "D", ""
                            datos1 = Strings.Right(Space(11) & Format(longi(i), "####0.00"), 11) & _
                                     Strings.Right(Space(7) & Format(dia, "###0.0"), 7) & _
                                     Strings.Right(Space(10) & Format(qo(i), "####0.00"), 10) & _
                                     Strings.Right(Space(9) & Format(a(ind), "####0.00"), 9) & _
                                     Strings.Right(Space(9) & Format(coef, "#0.00000"), 11)

                    End Select

                ' Strings.Right(Space(8), 8) is just eight blanks, and the row number is formatted
                ' with one decimal, so row 1 prints as 1.0.
                Case 1, 2, 5, 6
                    datos1 = "         ¨" & _
                             Strings.Right(Space(6) & Format(indice(i), "###0.0"), 6) & _
                              Strings.Right(Space(8), 8) & _
                            Strings.Right(Format(Module1.dia(indice(i)), "#####0.00"), 8) & _
                             Space(11) & _
                             Strings.Right(Format(coef, "###0.00"), 8)

                Case 3
                    datos1 = ""
                Case 4
                    datos1 = "  виж данни за възел     " & nudo(k)
            End Select
            Form10.TextBox1.Text += Newline & lin & datos1
        Next

    End Sub
    ''' <summary>
    ''' Lists the input parameters of nodes whose type carries equipment, one block per node, read
    ''' from the node's slots in ee starting at ijoe(i) + 1. Node types outside the Select below,
    ''' such as 0, 7 and 34, are skipped and not numbered.
    ''' </summary>
    Public Sub dnudose()

        Dim ncserv As Integer

        '************************************ INPUTS
        ' DATOS PARA LOS NUDOS ESPECIALES
        ' ////////////////////////////////
        Dim p1, p2, p3, p4 As Single

        Dim i, j As Integer
        '================================================================================

        ncserv = 0

        ' The count in the header comes from this type list, which is kept apart from the Select
        ' Case below but lists the same types. Adding a type to one does not add it to the other.
        For i = 1 To cnudo
            Select Case tnudo(i)
                Case 1, 2, 3, 4, 5, 6, 9, _
                    10, 11, 12, _
                    13, 14, 15, 16, 17, 18, 19, 20, 21, _
                        22, 23, 24, 32, 48, _
                            25, 26, 27

                    ncserv = ncserv + 1
            End Select
        Next

        Form10.TextBox1.Text += Newline & ""
        Form10.TextBox1.Text += Newline & "---------------------------------------------------------------------------------"
        Form10.TextBox1.Text += Newline & "ДАННИ ЗА СПЕЦИАЛНИТЕ ВЪЗЛИ:            БРОЙ СПЕЦИАЛНИ ВЪЗЛИ " & Format(ncserv, "######")
        Form10.TextBox1.Text += Newline & "---------------------------------------------------------------------------------"
        Form10.TextBox1.Text += Newline & "№                 Т И П   В Ъ З Е Л" & Space(5) & "П А Р А М Е Т Р И"
        Form10.TextBox1.Text += Newline & "---------------------------------------------------------------------------------"


        Dim dato1 As String
        Dim contsv As Integer = 0
        ' contsv numbers the printed blocks; it rises only inside a matching case, so plain nodes
        ' leave gaps in neither count nor numbering.
        For i = 1 To cnudo
            j = ijoe(i)

            Select Case tnudo(i)
                Case 1

                    contsv += 1
                    dato1 = vbTab & "Брой виндкесели = " & Format(ee(j + 18), "##0")


                    Form10.TextBox1.Text += Newline & Format(contsv, "d") & vbTab & _
                            Strings.Right(Space(19) & nudo(i), 19) & vbTab & _
                           Format(tnudo(i), "d") & dato1

                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Диаметър на виндкесела = " & Format(ee(j + 1), "#####0.00") & " мм"
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Диаметър на тръбната връзка = " & Format(ee(j + 2), "###0.00 мм")
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Дължина на тръбната връзка = " & Format(ee(j + 36), "#####0.00") & " м"
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Кота дъно виндкесел = " & Format(ee(j + 3), "#####0.00") & " м"
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Кота таван виндкесел = " & Format(ee(j + 4), "###0.00 м")
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Кота водно ниво във виндкесела = " & Format(ee(j + 23), "#####0.00") & " м"
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Коеф. загуби при втичане = " & Format(ee(j + 5), "#####0.00") & " с2/м5"
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Коеф. загуби при изтичане = " & Format(ee(j + 6), "###0.00 с2/м5")
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Експонент на закона за компрес. на въздуха = " & Format(ee(j + 8), "###0.00")


                Case 2

                    contsv += 1
                    dato1 = vbTab & "D torre = " & Format(ee(j + 1), "#####0.00") & " мм"

                    Form10.TextBox1.Text += Newline & Format(contsv, "d") & vbTab & _
                            Strings.Right(Space(19) & nudo(i), 19) & vbTab & _
                           Format(tnudo(i), "d") & dato1

                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Диаметър на тръбната връзка = " & Format(ee(j + 2), "###0.00") & " мм"
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Дължина на тръбната връзка = " & Format(ee(j + 36), "#####0.00") & " м"
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Кота дъно водна кула = " & Format(ee(j + 3), "#####0.00") & " м"
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Коеф. загуби при втичане = " & Format(ee(j + 5), "#####0.00") & " с2/м5"
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Коеф. загуби при изтичане = " & Format(ee(j + 6), "###0.00") & " с2/м5"


                Case 3

                    contsv += 1
                    dato1 = vbTab & "Диаметър на резервоара = " & Format(ee(j + 1), "#####0.00") & " мм"

                    Form10.TextBox1.Text += Newline & Format(contsv, "d") & vbTab & _
                           Strings.Right(Space(19) & nudo(i), 19) & vbTab & _
                           Format(tnudo(i), "d") & dato1

                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Диаметър на тръбната връзка = " & Format(ee(j + 2), "###0.00") & " мм"
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Кота дъно резервоар = " & Format(ee(j + 3), "#####0.00") & " м"
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Кота работно водно ниво в резервоара = " & Format(ee(j + 12), "###0.00") & " м"


                Case 4

                    contsv += 1
                    dato1 = vbTab & "Диаметър на резервоара = " & Format(ee(j + 1), "#####0.00") & " мм"

                    Form10.TextBox1.Text += Newline & Format(contsv, "d") & vbTab & _
                           Strings.Right(Space(19) & nudo(i), 19) & vbTab & _
                           Format(tnudo(i), "d") & dato1


                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Диаметър на тръбната връзка = " & Format(ee(j + 2), "###0.00") & " мм"
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Кота дъно резервоар = " & Format(ee(j + 3), "#####0.00") & " м"
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Дължина на резервоара = " & Format(ee(j + 4), "#####0.00") & " м"
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Брой въздушници = " & Format(ee(j + 5), "##0")
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Диаметър на отвора = " & Format(ee(j + 6), "###0.00 мм")


                Case 5, 6

                    contsv += 1
                    dato1 = vbTab & "Брой въздушници = " & Format(ee(j + 1), "##0")

                    Form10.TextBox1.Text += Newline & Format(contsv, "d") & vbTab & _
                          Strings.Right(Space(19) & nudo(i), 19) & vbTab & _
                           Format(tnudo(i), "d") & dato1


                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Диаметър на отвора = " & Format(ee(j + 2), "###0.00 мм")

                Case 9

                    contsv += 1

                    ' The valve code is stored one above the tvalvula index; Math.Max clamps a
                    ' stored 0 to the first name instead of indexing -1.
                    dato1 = vbTab & "Тип спирателен кран = " & tvalvula(Math.Max(ee(j + 1) - 1, 0))

                    Form10.TextBox1.Text += Newline & Format(contsv, "d") & vbTab & _
                           Strings.Right(Space(19) & nudo(i), 19) & vbTab & _
                           Format(tnudo(i), "d") & dato1


                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Диаметър на спирателния кран = " & Format(ee(j + 2), "####0.00")
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Диаграма на затваряне                 "
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Време (с)" & vbTab & "Степен на отваряне (%)"


                    ' ee(j + 3) holds the number of (time, opening) pairs; pair p sits at j + 6 +
                    ' 2p and j + 7 + 2p, so the first pair is j + 8, j + 9 and the second j + 10,
                    ' j + 11. A count of 0 prints no rows.
                    For p1 = 1 To ee(j + 3)
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & Format(ee(j + 6 + 2 * p1), "####0.00") & vbTab & vbTab & Format(ee(j + 7 + 2 * p1), "####0.00")
                    Next

                Case 10, 11

                    contsv += 1
                    dato1 = vbTab & "Брой удароубиватели = " & Format(ee(j + 1), "##0")


                    Form10.TextBox1.Text += Newline & Format(contsv, "d") & vbTab & _
                           Strings.Right(Space(19) & nudo(i), 19) & vbTab & _
                           Format(tnudo(i), "d") & dato1


                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Налягане на задействане = " & Format(ee(j + 2), "###0.00 м")
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Дебит при пределно отваряне = " & Format(ee(j + 4), "#####0.00") & " л/с"
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Налягане на пределно отваряне = " & Format(ee(j + 3), "###0.00 м")


                Case 12

                    contsv += 1
                    dato1 = vbTab & "Брой удароубиватели = " & Format(ee(j + 1), "##0")


                    Form10.TextBox1.Text += Newline & Format(contsv, "d") & vbTab & _
                           Strings.Right(Space(19) & nudo(i), 19) & vbTab & _
                           Format(tnudo(i), "d") & dato1


                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Налягане на задействане = " & Format(ee(j + 2), "###0.00 м")
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Дебит при пределно отваряне = " & Format(ee(j + 4), "#####0.00") & " л/с"
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Налягане на пределно отваряне = " & Format(ee(j + 3), "###0.00 м")
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Тип спирателен кран = " & tvalvula(Math.Max(ee(j + 7) - 1, 0))
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Диаметър на спирателния кран = " & Format(ee(j + 8), "####0.00")
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Диаграма на затваряне                 "
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Време (с)" & vbTab & "Степен на отваряне (%)"

                    ' Same layout as type 9 but shifted: the pair count is at j + 9 and pair p at
                    ' j + 10 + 2p, so the first pair is j + 12, j + 13.
                    For p2 = 1 To ee(j + 9)
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & Format(ee(j + 10 + 2 * p2), "####0.00") & vbTab & vbTab & Format(ee(j + 11 + 2 * p2), "####0.00")
                    Next

                    '******************
                    ' BOMBAS
                    '*****************
                Case 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, _
                    32, 48

                    contsv += 1
                    dato1 = vbTab & "Брой помпи = " & Format(ee(j + 1), "##0")


                    Form10.TextBox1.Text += Newline & Format(contsv, "d") & vbTab & _
                           Strings.Right(Space(19) & nudo(i), 19) & vbTab & _
                           Format(tnudo(i), "d") & dato1


                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Номинални обороти в минута = " & Format(ee(j + 2), "######0")
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Махов момент GD2 = " & Format(ee(j + 3), "######0.00 kg.m2")
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Местни загуби на напор = " & Format(ee(j + 35), "###0.00") & " м"
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Q с което са изчислени = " & Format(ee(j + 36), "#####0.00  л/с")


                    ' Type 32 has no water level line; the other pump types print ee(j + 37).
                    If tnudo(i) <> 32 Then
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Кота водно ниво = " & Format(ee(j + 37), "###0.00") & " м"
                    End If
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Помпена характеристика, " & Format(ee(j + 4), "#0") & " точки"
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Q(л/с)" & vbTab & "H(м)" & vbTab & "Еф(%)"


                    ' For n points p3 runs from 5 to 4 + n: Q sits at j + p3, H ten slots later
                    ' and efficiency twenty later. With n = 3 that is Q in j + 5 to j + 7, H in j
                    ' + 15 to j + 17 and efficiency in j + 25 to j + 27; an eleventh point would
                    ' read its Q from the slot holding the first H.
                    For p3 = 5 To 4 + ee(j + 4)

                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & Format(ee(j + p3), "####0.00") & vbTab & Format(ee(j + p3 + 10), "#####0.00") & vbTab & Format(ee(j + p3 + 20), "###0.00")

                    Next

                    Select Case tnudo(i)
                        Case 15
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Диаметър на байпаса = " & Format(ee(j + 38), "####0.00") & " мм"
                        ' Types 16 and 48 read the valve from j + 39 without the Math.Max guard
                        ' used for types 9 and 12, so a stored 0 gives index -1 and tvalvula
                        ' throws.
                        Case 16, 48
                            ' As for every type, the stored valve type is one higher than the
                            ' tvalvula index (Form9 stores the 1-based position; for 9 and 12 a
                            ' zero shows the first entry, as in Form9).
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Тип затворен орган: " & tvalvula(ee(j + 39) - 1)
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Диаметър на спирателния кран = " & Format(ee(j + 38), "####0.00") & " мм"
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Диаграма на затваряне                 "
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Време (с)" & vbTab & "Степен на отваряне (%)"


                            ' The pair count is at j + 40 and pair p at j + 54 + 2p and j + 55 +
                            ' 2p, so the first pair is j + 56, j + 57.
                            For p4 = 1 To ee(j + 40)
                                Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & Format(ee(j + 54 + 2 * p4), "####0.00") & vbTab & vbTab & Format(ee(j + 55 + 2 * p4), "####0.00")
                            Next


                        ' Types 17 to 24 append the attached device's parameters from j + 38
                        ' onward, after the pump block; types 17 to 20 also read j + 71, and 17
                        ' and 18 read j + 68.
                        Case 17, 18
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Брой виндкесели = " & Format(ee(j + 68), "##0")
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Диаметър на виндкесела = " & Format(ee(j + 38), "####0.00") & " мм"
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Диаметър на тръбната връзка = " & Format(ee(j + 39), "####0.00 мм")
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Дължина на тръбната връзка = " & Format(ee(j + 71), "#####0.00") & " м"
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Кота дъно виндкесел = " & Format(ee(j + 40), "#####0.00") & " м"
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Кота таван = " & Format(ee(j + 41), "###0.00 м")
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Кота водно ниво във виндкесела = " & Format(ee(j + 44), "###0.00") & " м"
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Коеф. загуби при втичане = " & Format(ee(j + 42), "####0.00") & " с2/м5"
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Коеф. загуби при изтичане = " & Format(ee(j + 43), "####0.00 с2/м5")
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Експонент на закона за компрес. на въздуха = " & Format(ee(j + 45), "####0.00")
                        Case 19, 20
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Диаметър на водната кула = " & Format(ee(j + 38), "####0.00") & " мм"
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Диаметър на тръбната връзка = " & Format(ee(j + 39), "####0.00 мм")
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Дължина на тръбната връзка = " & Format(ee(j + 71), "#####0.00") & " м"
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Кота дъно водна кула = " & Format(ee(j + 41), "###0.00") & " м"
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Коеф. загуби при втичане = " & Format(ee(j + 42), "####0.00") & " с2/м5"
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Коеф. загуби при изтичане = " & Format(ee(j + 43), "####0.00") & " с2/м5"

                        Case 21
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Диаметър на резервоара = " & Format(ee(j + 38), "####0.00") & " мм"
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Диаметър на тръбната връзка = " & Format(ee(j + 39), "####0.00 мм")
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Кота дъно резервоар = " & Format(ee(j + 40), "###0.00") & " м"
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Кота работно водно ниво в резервоара = " & Format(ee(j + 41), "####0.00") & " м"

                        Case 22
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Диаметър на резервоара = " & Format(ee(j + 38), "####0.00") & " мм"
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Диаметър на тръбната връзка = " & Format(ee(j + 39), "####0.00") & " мм"
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Дължина = " & Format(ee(j + 41), "###0.00 м")
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Кота дъно резервоар = " & Format(ee(j + 40), "###0.00") & " м"
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Брой въздушници = " & Format(ee(j + 42), "##0")
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Диаметър на отвора = " & Format(ee(j + 43), "###0.00") & "mm"

                        Case 23, 24

                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Брой удароубиватели = " & Format(ee(j + 38), "##0")
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Налягане на задействане = " & Format(ee(j + 39), "###0.00m")
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Дебит при пределно отваряне = " & Format(ee(j + 41), "##0") & " л/с"
                            Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Налягане на пределно отваряне = " & Format(ee(j + 40), "###0.00") & "m"


                    End Select


                ' The turbine types share one block; 27 adds nominal flow and head and labels ee(j
                ' + 8) as an opening time, while 25 and 26 label the same slot as a closing time.
                Case 25, 26, 27

                    contsv += 1
                    dato1 = vbTab & "Брой турбини = " & Format(ee(j + 1), "##0")

                    Form10.TextBox1.Text += Newline & Format(contsv, "d") & vbTab & _
                           Strings.Right(Space(19) & nudo(i), 19) & vbTab & _
                           Format(tnudo(i), "d") & dato1


                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Кота водно ниво = " & Format(ee(j + 11), "###0.00 м")
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Номинални обороти в минута = " & Format(ee(j + 2), "###0")
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Махов момент GD2 = " & Format(ee(j + 3), "###0.00 kg.m2")
                    If tnudo(i) = 27 Then
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Номинален дебит една турбина = " & Format(ee(j + 14), "#####0.00") & " л/с"
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "Номинален напор една турбина = " & Format(ee(j + 13), "#####0.00m")
                    End If


                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Максимален КПД на турбината = " & Format(ee(j + 4), "##0.00") & " %"
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Степен на отваряне за макс. КПД = " & Format(ee(j + 5), "##0.00") & " %"
                    If tnudo(i) = 27 Then
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Оптимални обороти/мин = " & Format(ee(j + 6), "###0")
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Време за отваряне на направляващия апарат (с) = " & Format(ee(j + 8), "###0.00 s")
                    Else
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Оптимални обороти/мин = " & Format(ee(j + 6), "###0")
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Време за затваряне на направляващия апарат (с) =  = " & Format(ee(j + 8), "###0.00 s")
                    End If
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Местни загуби на напор ВЕЦ = " & Format(ee(j + 9), "###0.00") & " м"
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Q с което са изчислени = " & Format(ee(j + 10), "######0.00") & " л/с"
                    Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Специфични обороти (метрични, 110-680) = " & Format(ee(j + 21), "#####0")
            End Select

        Next '************************************************************************************


    End Sub


    ''' <summary>
    ''' Writes results for nodes with equipment, one block per node, from result slots in each
    ''' node's ee block (j + 15 to j + 20 for type 1, for example) together with zn, vmaxn and
    ''' qvmaxn.
    ''' </summary>
    Public Sub rnudose()

        '************************************ RESULTADOS
        ' DATOS PARA LOS NUDOS ESPECIALES
        ' /////////////////////////////////
        Dim ncserv As Integer

        Dim i, j As Integer
        '================================================================================

        ncserv = 0
        If ncserv > 0 Then

            Form10.TextBox1.Text += Newline & ""
            Form10.TextBox1.Text += Newline & "---------------------------------------------------------------------------------"
            Form10.TextBox1.Text += Newline & "РЕЗУЛТАТИ ЗА СПЕЦИАЛНИТЕ ВЪЗЛИ:         БРОЙ СПЕЦИАЛНИ ВЪЗЛИ " & Format(ncserv, "######")
            Form10.TextBox1.Text += Newline & "---------------------------------------------------------------------------------"
            Form10.TextBox1.Text += Newline & "№                   Т И П   В Ъ З Е Л" & Space(5) & "П А Р А М Е Т Р И"
            Form10.TextBox1.Text += Newline & "---------------------------------------------------------------------------------"


            Dim dato1 As String
            Dim contsv As Integer = 0

            For i = 1 To cnudo

                j = ijoe(i)

                Select Case tnudo(i)
                    Case 1

                        contsv += 1
                        dato1 = vbTab & "Макс. обем въздух (по винкесел) = " & Format(ee(j + 15), "####0.0") & " m3"


                        Form10.TextBox1.Text += Newline & Format(contsv, "d") & vbTab & _
                           Strings.Right(Space(19) & nudo(i), 19) & vbTab & _
                           Format(tnudo(i), "d") & dato1


                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Макс. в.ниво (спрямо възела) = " & Format(ee(j + 16), "###0.00") & " м"
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Мин. в.ниво (спрямо възела) = " & Format(ee(j + 17), "###0.00") & " м"
                        ' Levels in ee are relative to the node, so subtracting the bottom's
                        ' height above the node, ee(j + 3) - zn(i), gives height above the vessel
                        ' bottom: a level of 5 with the bottom at 102 and the node at 100 gives 3.
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Макс. в.ниво спрямо дъното на видкесела = " & Format(ee(j + 16) - (ee(j + 3) - zn(i)), "###0.00") & " м"
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Мин. в.ниво спрямо дъното на видкесела = " & Format(ee(j + 17) - (ee(j + 3) - zn(i)), "###0.00") & " м"
                        ' The outflow slot is printed negated and the inflow slot is not; both are
                        ' multiplied by 1000 for the л/с column.
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Макс. дебит изтичане от виндкесела = " & Format(-1000 * ee(j + 20), "#####0.00") & " л/с"
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Макс. дебит втичане към виндкесела = " & Format(1000 * ee(j + 19), "#####0.00") & " л/с"


                        ' Remaining water as a percentage of the vessel height from bottom to
                        ' ceiling: a minimum of 3 m above the bottom in a vessel from 102 to 108
                        ' gives 50 %.
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Резерв вода = " & Format(100 * (ee(j + 17) - (ee(j + 3) - zn(i))) / (ee(j + 4) - ee(j + 3)), "##0.00") & " %"


                    Case 2

                        contsv += 1
                        dato1 = vbTab & "Макс. в.ниво (спрямо възела) = " & Format(ee(j + 16), "###0.00") & " м"


                        Form10.TextBox1.Text += Newline & Format(contsv, "d") & vbTab & _
                           Strings.Right(Space(19) & nudo(i), 19) & vbTab & _
                           Format(tnudo(i), "d") & dato1


                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Мин. в.ниво (спрямо възела) = " & Format(ee(j + 17), "###0.00") & " м"
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Макс. в.ниво спрямо дъното на кулата = " & Format(ee(j + 16) - (ee(j + 3) - zn(i)), "###0.00") & " м"
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Altura minima sobre el fondo de la torre = " & Format(ee(j + 17) - (ee(j + 3) - zn(i)), "###0.00") & " м"
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Макс. дебит изтичане от кулата = " & Format(-1000 * ee(j + 20), "#####0.00") & " л/с"
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Макс. дебит втичане към кулата = " & Format(1000 * ee(j + 19), "#####0.00") & " л/с"

                        '*********************************************************************************************************************
                    Case 3

                        contsv += 1
                        dato1 = vbTab & "Мин. в.ниво (спрямо възела) = " & Format(ee(j + 17), "###0.00") & " м"

                        dato1 = vbTab & "Altura minima sobre el fondo del tanque = " & Format(ee(j + 17) - (ee(j + 3) - zn(i)), "###0.00") & " м"


                        Form10.TextBox1.Text += Newline & Format(contsv, "d") & vbTab & _
                           Strings.Right(Space(19) & nudo(i), 19) & vbTab & _
                           Format(tnudo(i), "d") & dato1



                    Case 4

                        contsv += 1
                        dato1 = vbTab & "Мин. в.ниво (спрямо възела) = " & Format(ee(j + 12), "###0.00") & " м"


                        Form10.TextBox1.Text += Newline & Format(contsv, "d") & vbTab & _
                           Strings.Right(Space(19) & nudo(i), 19) & vbTab & _
                           Format(tnudo(i), "d") & dato1


                        ' Flow per valve is the node's maximum air flow times 1000 divided by the
                        ' valve count in ee(j + 5).
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Макс. дебит въздух (по въздушник) = " & Format(1000 * qvmaxn(i) / ee(j + 5), "###0.00") & " л/с"
                        ' Air velocity is the flow divided by the valve count times the area of
                        ' one opening, 0.7854 times the diameter in metres squared: 0.05 m3/s
                        ' through two 100 mm openings gives about 3.18 m/s.
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Макс. въздуш. скорост = " & Format(qvmaxn(i) / (ee(j + 5) * 0.7854 * (0.001 * ee(j + 2)) ^ 2), "###0.00") & " m/s"

                    Case 5, 6

                        contsv += 1
                        dato1 = vbTab & "Макс. обем въздух = " & Format(vmaxn(i), "###0.0") & " m3"


                        Form10.TextBox1.Text += Newline & Format(contsv, "d") & vbTab & _
                            Strings.Right(Space(19) & nudo(i), 19) & vbTab & _
                            Format(tnudo(i), "d") & dato1

                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Макс. дебит въздух (по въздушник) = " & Format(1000 * qvmaxn(i) / ee(j + 1), "###0.00 л/с")
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Макс. въздуш. скорост = " & Format(qvmaxn(i) / (ee(j + 5) * 0.7854 * (0.001 * ee(j + 2)) ^ 2), "###0.00") & " m/s"


                    Case 10, 11, 12

                        contsv += 1
                        dato1 = vbTab & "Макс. дебит = " & Format(1000 * ee(j + 6), "####0.00") & " л/с"

                        Form10.TextBox1.Text += Newline & Format(contsv, "d") & vbTab & _
                            Strings.Right(Space(19) & nudo(i), 19) & vbTab & _
                           Format(tnudo(i), "d") & dato1

                    Case 15, 16, 48

                        contsv += 1
                        ' Printed as the negative of ee(j + 42) times the nominal speed in ee(j +
                        ' 2), so a negative stored value prints as a positive speed.
                        dato1 = vbTab & "Макс. обратни обороти/минута = " & Format(-ee(j + 42) * ee(j + 2), "####0.0")

                        Form10.TextBox1.Text += Newline & Format(contsv, "d") & vbTab & _
                            Strings.Right(Space(19) & nudo(i), 19) & vbTab & _
                           Format(tnudo(i), "d") & dato1


                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Макс. обратен дебит = " & Format(-1000 * ee(j + 43), "###0.00 л/с")


                    Case 17, 18

                        contsv += 1
                        dato1 = vbTab & "Макс. обем въздух (по винкесел) = " & Format(ee(j + 62), "####0.0") & " m3"


                        Form10.TextBox1.Text += Newline & Format(contsv, "d") & vbTab & _
                           Strings.Right(Space(19) & nudo(i), 19) & vbTab & _
                           Format(tnudo(i), "d") & dato1


                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Макс. в.ниво (спрямо възела) = " & Format(ee(j + 63), "###0.00") & " м"
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Мин. в.ниво (спрямо възела) = " & Format(ee(j + 64), "###0.00") & " м"


                        ' Same bottom-relative conversion as type 1, with the bottom elevation in
                        ' ee(j + 40) and the levels in j + 63 and j + 64.
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Макс. в.ниво спрямо дъното на видкесела = " & Format(ee(j + 63) - (ee(j + 40) - zn(i)), "###0.00") & " м"
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Мин. в.ниво спрямо дъното на видкесела = " & Format(ee(j + 64) - (ee(j + 40) - zn(i)), "###0.00") & " м"
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Макс. дебит изтичане от виндкесела = " & Format(-1000 * ee(j + 70), "#####0.00") & " л/с"
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Макс. дебит втичане към виндкесела = " & Format(1000 * ee(j + 69), "#####0.00") & " л/с"

                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Резерв вода = " & Format(100 * (ee(j + 64) - (ee(j + 40) - zn(i))) / (ee(j + 41) - ee(j + 40)), "") & " %"


                    Case 19, 20

                        contsv += 1
                        dato1 = vbTab & "Макс. в.ниво (спрямо възела) = " & Format(ee(j + 63), "##0.0") & " м"

                        Form10.TextBox1.Text += Newline & Format(contsv, "d") & vbTab & _
                           Strings.Right(Space(19) & nudo(i), 19) & vbTab & _
                           Format(tnudo(i), "d") & dato1


                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Мин. в.ниво (спрямо възела) = " & Format(ee(j + 64), "###0.00") & " м"

                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Макс. в.ниво спрямо дъното на кулата = " & Format(ee(j + 63) - (ee(j + 40) - zn(i)), "###0.00") & " м"
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Мин. в.ниво спрямо дъното  на кулата = " & Format(ee(j + 64) - (ee(j + 40) - zn(i)), "###0.00") & " м"

                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Макс. дебит изтичане от кулата = " & Format(-1000 * ee(j + 70), "#####0.00") & " л/с"
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Макс. дебит втичане към кулата = " & Format(1000 * ee(j + 69), "#####0.00") & " л/с"


                    Case 21

                        contsv += 1
                        dato1 = vbTab & "Мин. в.ниво (спрямо възела) = " & Format(ee(j + 64), "##0.0") & " м"


                        Form10.TextBox1.Text += Newline & Format(contsv, "d") & vbTab & _
                           Strings.Right(Space(19) & nudo(i), 19) & vbTab & _
                           Format(tnudo(i), "d") & dato1


                    Case 22

                        contsv += 1
                        dato1 = vbTab & "Мин. в.ниво (спрямо възела) = " & Format(ee(j + 64), "##0.0") & " м"


                        Form10.TextBox1.Text += Newline & Format(contsv, "d") & vbTab & _
                           Strings.Right(Space(19) & nudo(i), 19) & vbTab & _
                           Format(tnudo(i), "d") & dato1

                        ' Same air flow and velocity formulas as type 4, with the valve count in
                        ' ee(j + 42) and the opening diameter in ee(j + 43).
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Макс. дебит въздух (по въздушник) = " & Format(1000 * qvmaxn(i) / ee(j + 42), "###0.00") & " л/с"
                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Макс. въздуш. скорост = " & Format(qvmaxn(i) / (ee(j + 42) * 0.7854 * (0.001 * ee(j + 43)) ^ 2), "###0.00") & " m/s"


                    Case 23, 24

                        contsv += 1
                        dato1 = vbTab & "Макс. дебит = " & Format(1000 * ee(j + 43), "####0.00") & " л/с"

                        Form10.TextBox1.Text += Newline & Format(contsv, "d") & vbTab & _
                            Strings.Right(Space(19) & nudo(i), 19) & vbTab & _
                           Format(tnudo(i), "d") & dato1


                    Case 26

                        contsv += 1
                        dato1 = vbTab & "Макс. обратни обороти/минута = " & Format(ee(j + 2) * ee(j + 18), "####0.00")

                        Form10.TextBox1.Text += Newline & Format(contsv, "d") & vbTab & _
                            Strings.Right(Space(19) & nudo(i), 19) & vbTab & _
                           Format(tnudo(i), "d") & dato1


                    Case 27

                        contsv += 1
                        ' Printed as the product of ee(j + 19) and ee(j + 18); the second line
                        ' prints ee(j + 20) as stored.
                        dato1 = vbTab & "T установяване-обороти = " & Format(ee(j + 19) * ee(j + 18), "####0.00") & " s"

                        Form10.TextBox1.Text += Newline & Format(contsv, "d") & vbTab & _
                            Strings.Right(Space(19) & nudo(i), 19) & vbTab & _
                           Format(tnudo(i), "d") & dato1


                        Form10.TextBox1.Text += Newline & vbTab & vbTab & vbTab & vbTab & vbTab & "Т установяване-мощност = " & Format(ee(j + 20), "###0.00") & " s"

                End Select

            Next 'For i = 1 To cnudo

        End If

    End Sub

    ''' <summary>
    ''' Returns the text after the last backslash: C:\data\net.dat gives net.dat. With no backslash
    ''' LastIndexOf returns -1 and Substring(0) returns the whole path.
    ''' </summary>
    Function GetFileName(ByVal filepath As String) As String
        Dim i As Integer

        i = filepath.LastIndexOf("\")
        GetFileName = filepath.Substring(i + 1)

    End Function


    ''' <summary>
    ''' Shows the usage steps for the main menu as an information box; nothing else happens.
    ''' </summary>
    Private Sub MenuItem19_Click(sender As Object, e As EventArgs) Handles MenuItem19.Click
        ShowMsg("Последователност за извършване на моделирането:" & vbCrLf & vbCrLf & _
                        "1. Представете напорната система в схема от възли съединени с трьби" & vbCrLf & _
                        "2. Въведете общите данни, чрез Входни данни/Общи" & vbCrLf & _
                        "3. Въведете данните за възлите, чрез Входни данни/За възлите" & vbCrLf & _
                        "4. Въведете данните за участъците, чрез Входни данни/За участъците" & vbCrLf & _
                        "5. Проверете съвместимостта на началните условия, чрез Начални условия/По възли и Начални условия/По участъци. Неголяма несъвместимост е допустима." & vbCrLf & _
                        "5. Проверете корекциите на скоростта на ударната вълна породена от дискретизацията, чрез Подготовка/Дискретизация, и ако е нужно настройте броя подучастъци. Колкото повече подучастъци имате толкова по-прецизно ще е численото моделиране, но и толкова по-бавно." & vbCrLf & _
                        "6. Изберете последователността от участъци, както и възлите за които искате визуализация, и ако желаете продължителността която искате да моделирате, чрез Подготовка//Продължителност и визуализация." & vbCrLf & _
                        "7. Пристъпете към самото моделиране, чрез Моделиране." & vbCrLf & _
                        "8. Вижте, и евентуално откопирайте резултатите, чрез Резултати." _
                        , ShowMsgImage.Info, "Упътване за главното меню.")

        Return
    End Sub

    Private Sub MenuItem26_Click(sender As Object, e As EventArgs) Handles MenuItem26.Click
        ShowMsg("ИМХУАСГ" & vbCrLf & vbCrLf & _
         "Интерактивно Mоделиране на Хидравличен УдАр в напорни Системи, малки и Големи" & vbCrLf & vbCrLf & _
        "Version 1.00.0000" & vbCrLf & vbCrLf & _
        "Концепция и програмиране: проф. д-р. инж. Иван А. Примеров" & vbCrLf & _
        "Превод и приложение: доц. д-р. инж. Петър Б. Образцов" & vbCrLf & vbCrLf & _
        "Висше училище за инженерни науки, 2024 г." & vbCrLf & vbCrLf, _
               ShowMsgImage.Info, "Относно ИМХУАСГ")

    End Sub


    ''' <summary>
    ''' Same as MenuItem21 except that caso is set to 1.
    ''' </summary>
    Private Sub MenuItem20_Click(sender As Object, e As EventArgs) Handles MenuItem20.Click
        If t > 0 Then
            caso = 1
            Dim v As New Form7
            CU()
            v.Show()
            rcu()

        Else
            ShowMsg("Трябва първо да се изпълни моделирането.", ShowMsgImage.Alert, "Грешка")
            Return

        End If
    End Sub


    ''' <summary>
    ''' Needs t above zero. With exactly one pipe the report covers pipe 1 and lista is not read;
    ''' otherwise it follows lista, which must then hold at least one entry.
    ''' </summary>
    Private Sub MenuItem28_Click(sender As Object, e As EventArgs) Handles MenuItem28.Click
        If t > 0 Then
            If ctramo = 1 Then
                TablaResTramosArchivo(1)
            Else
                TablaResTramosArchivo(0)
            End If

        Else
            ShowMsg("Трябва първо да се изпълни моделирането.", ShowMsgImage.Alert, "Грешка")
            Return
        End If
    End Sub


    ''' <summary>
    ''' Like the other result entries, this one checks t above zero before anything else.
    ''' </summary>
    Private Sub MenuItem27_Click(sender As Object, e As EventArgs) Handles MenuItem27.Click
        If t > 0 Then
            Dim ncserv As Boolean = False

            If ncserv Then
                Form13.Show()
            Else
                ShowMsg("Няма специални възли", ShowMsgImage.Alert, "Грешка")
                Return
            End If
        Else
            ShowMsg("Трябва първо да се изпълни моделирането.", ShowMsgImage.Alert, "Грешка")
            Return

        End If
    End Sub


#End Region

End Class
