''' <summary>
''' Example for the GarleNo library: fills Module1 with a small network, lets GarleNo's Form8 solve
''' it, then shows the result and data windows. Closing the solver window ends the example.
''' </summary>
Public Module Ejemplo

    ''' <summary>
    ''' A reservoir, a pump node (one pump, 5 curve points), three demand nodes and five pipes
    ''' with one loop (В1-В2-В3), Manning losses. Units as typed by the user: l/s, mm, m, %.
    ''' </summary>
    Public Sub Llenar()
        Dim i As Integer

        Nombre = "Пример GarleNo"
        descn(0) = "ВЪЗЕЛ БЕЗ СЪОРЪЖЕНИЕ        "
        descn(7) = "ГОЛЯМ РЕЗЕРВ.ИЛИ СВОБ.ИЗТИЧ."
        descn(13) = "РАБОТЕЩА ПОМПА              "
        descn(34) = "НЕПРОМЕНЯЩА СЕ КОНСУМАЦИЯ   "
        desct(0) = "Тръбопровод"
        tvalvula = {"Шибър", "Бътерфлай", "Хидрант", "Кран", "Сферичен", "Сферичен VAG-Armaturen", "Игла"}
        cdn(0) = 1
        cdn(7) = 1
        cdn(13) = 67
        cdn(34) = 1

        cnudo = 5
        ctramo = 5
        cindice = 2
        formula = "M"
        nudo = {"", "Резерв.", "Помпа", "В1", "В2", "В3"}
        tnudo = {0, 7, 13, 34, 34, 34}
        zn = {0, 125, 45, 60, 65, 62}
        ReDim ijoe(cnudo + 1)
        For i = 1 To cnudo
            ijoe(i + 1) = ijoe(i) + cdn(tnudo(i))
        Next
        ReDim ee(ijoe(cnudo + 1))
        ' Reservoir: water level (m).
        ee(ijoe(1) + 1) = 130
        ' Pump: pumps, points, Q (l/s), H (m), efficiency (%), local loss (m) at Q (l/s), suction
        ' level (m), NPSH (m).
        i = ijoe(2)
        ee(i + 1) = 1
        ee(i + 4) = 5
        Array.Copy(New Single() {0, 20, 40, 60, 80}, 0, ee, i + 5, 5)
        Array.Copy(New Single() {95, 92.4, 86.6, 77.6, 65.4}, 0, ee, i + 15, 5)
        Array.Copy(New Single() {0, 45, 70, 78, 70}, 0, ee, i + 25, 5)
        ee(i + 35) = 1
        ee(i + 36) = 50
        ee(i + 37) = 48
        Array.Copy(New Single() {2, 2.5, 3.2, 4.5, 6.5}, 0, ee, i + 51, 5)
        ' Demands (l/s).
        ee(ijoe(3) + 1) = 20
        ee(ijoe(4) + 1) = 25
        ee(ijoe(5) + 1) = 15

        tramo = {"", "1", "2", "3", "4", "5"}
        ReDim nudos(ctramo, 2)
        nudos(1, 1) = 2 : nudos(1, 2) = 3
        nudos(2, 1) = 3 : nudos(2, 2) = 4
        nudos(3, 1) = 4 : nudos(3, 2) = 5
        nudos(4, 1) = 3 : nudos(4, 2) = 5
        nudos(5, 1) = 4 : nudos(5, 2) = 1
        TTRAMO = {0, 0, 0, 0, 0, 0}
        longi = {0, 800, 600, 500, 700, 1000}
        indice = {0, 1, 2, 2, 2, 1}
        ReDim qo(ctramo), qdistr(ctramo)
        dia = {0, 300, 200}
        cc = {0, 0.011, 0.011}
    End Sub

    Sub Main()
        Llenar()
        Dim f8 As New Form8
        f8.Show()
        Dim y As Integer = 0
        For Each f As Form In {New Form3, New Form4, New Form13, New Form11, New DatosNodos}
            f.StartPosition = FormStartPosition.Manual
            f.Location = New Point(40 + y, 40 + y)
            y = y + 40
            f.Show()
        Next
        Application.Run(f8)
    End Sub

End Module
