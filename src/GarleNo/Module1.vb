Partial Module Module1

    Public Enum ShowMsgButtons
        OkOnly = 0          ' <OK> 
        ContinueCancel = 1  ' <Continue> <Cancel>
        YesNo = 2           ' <Yes> <No>
        YesNoCancel = 3     ' <Yes> <No> <Cancel>
    End Enum

    Public Enum ShowMsgDefaultButton
        Button1 = 0
        Button2 = 1
        Button3 = 2
    End Enum

    Public Enum ShowMsgImage
        Info = 0
        Alert = 1
        Confirm = 2
        Critical = 3
        Security = 4
        UnderConstruction = 5
    End Enum

    ''' <summary>
    ''' Shows a modal dialog and returns the button pressed. Only Confirm gets two buttons; every
    ''' other image keeps the single OK button set here. QuestionText is shown only for Confirm,
    ''' because the label is cleared first.
    ''' </summary>
    Public Function ShowMsg(ByVal Text As String, _
                            ByVal QuestionText As String, _
                            ByVal Icon As ShowMsgImage, _
                            ByVal Title As String) _
                            As DialogResult

        Dim f As New ShowMsgForm

        f.Text = Title
        f.TextLabel.Text = Text
        f.QuestionTextLabel.Text = ""
        f.Button1.Visible = True
        f.Button1.Text = "OK"
        f.Button1.DialogResult = DialogResult.OK
        f.Button2.Visible = False
        f.Button3.Visible = False
        f.Sound = System.Media.SystemSounds.Question

        Select Case Icon
            Case ShowMsgImage.Alert
                f.MessagePictureBox.Image = My.Resources.Resource8.Warning
                f.Sound = System.Media.SystemSounds.Asterisk

            Case ShowMsgImage.Confirm
                f.Button1.Visible = True
                ' Button1 is No and Button2 is Yes. Callers stop only on DialogResult.No, so any
                ' other result, including closing the window, lets checking go on.
                f.Button1.Text = "Не"
                f.Button1.DialogResult = DialogResult.No
                f.Button2.Visible = True
                f.Button2.Text = "Да"
                f.Button2.DialogResult = DialogResult.Yes
                f.Button3.Visible = False
                f.QuestionTextLabel.Text = QuestionText
                f.MessagePictureBox.Image = My.Resources.Resource9.Confirm
                f.Sound = System.Media.SystemSounds.Question

            Case ShowMsgImage.Critical
                f.MessagePictureBox.Image = My.Resources.Resource7.NotAllowed
                f.Sound = System.Media.SystemSounds.Hand

            Case ShowMsgImage.Info
                f.MessagePictureBox.Image = My.Resources.Resource6.Info
                f.Sound = System.Media.SystemSounds.Asterisk

            ' Security and UnderConstruction set no picture.
            Case ShowMsgImage.Security
                f.Sound = System.Media.SystemSounds.Beep

            Case ShowMsgImage.UnderConstruction
                f.Sound = System.Media.SystemSounds.Asterisk

        End Select

        f.Text = Title
        f.TextLabel.Text = Text
        f.SizeForm()
        f.StartPosition = FormStartPosition.CenterScreen
        ShowMsg = f.ShowDialog()
        f.Dispose()

    End Function

    ''' <summary>
    ''' ShowMsg with no question.
    ''' </summary>
    Public Function ShowMsg(ByVal Text As String, _
                            ByVal Icon As ShowMsgImage, _
                            ByVal Title As String) _
                            As DialogResult
        Return ShowMsg(Text, "", Icon, Title)
    End Function

    ''' <summary>
    ''' The head mismatch of each pipe from the last calpre1 and how each node got its head: 0 not
    ''' yet, 1 from a node that fixes one, 3 the start node of a part where no node fixes the head,
    ''' 2 carried from there.
    ''' </summary>
    Private difH(2) As Single
    Private origen(2) As Integer

    ''' <summary>
    ''' Initial (steady) state: hn, qn and perd, in SI units.
    ''' </summary>
    Public Sub calpre1()
        Dim i, j, k, n1, n2 As Integer
        Dim cambio As Boolean
        Dim P1, P2, P3, q As Single
        Dim zq(10), zh(10) As Single

        ReDim hn(cnudo), qn(cnudo), perd(ctramo), difH(ctramo), origen(cnudo)
        ' Flow at the node: pipe flows in minus out. Loss signed with the flow, from n1 to n2.
        For k = 1 To ctramo
            n1 = nudos(k, 1)
            n2 = nudos(k, 2)
            qn(n1) = qn(n1) - qo(k)
            qn(n2) = qn(n2) + qo(k)
            perd(k) = PerdidaTramo(k)
        Next k
        ' Nodes that fix the head: type 7 its water level, a pump its sump level plus the head of
        ' one pump at its share of the flow, from the curve fitted as in checkbom, less the local
        ' losses, ee(j + 35) at the flow ee(j + 36) of the station.
        For i = 1 To cnudo
            j = ijoe(i)
            Select Case tnudo(i)
                Case 7
                    hn(i) = ee(j + 1)
                    origen(i) = 1
                Case 13 To 24
                    For k = 1 To CInt(ee(j + 4))
                        zq(k) = ee(j + 4 + k)
                        zh(k) = ee(j + 14 + k)
                    Next k
                    parabola(zq, zh, P1, P2, P3, CInt(ee(j + 4)))
                    q = -qn(i) / ee(j + 1)
                    hn(i) = ee(j + 37) + P1 + P2 * q + P3 * q ^ 2
                    If ee(j + 36) > 0 Then hn(i) = hn(i) - ee(j + 35) * (qn(i) / ee(j + 36)) ^ 2
                    origen(i) = 1
            End Select
        Next i
        ' Heads are carried along the pipes (closed pipes, internal pumps and regulating devices
        ' carry none) until a sweep reaches no new node. A part that no fixed head reaches starts
        ' from the elevation of its first node.
        Do
            Do
                cambio = False
                For k = 1 To ctramo
                    n1 = nudos(k, 1)
                    n2 = nudos(k, 2)
                    If Lleva(k) And (origen(n1) = 0) <> (origen(n2) = 0) Then
                        If origen(n1) = 0 Then
                            hn(n1) = hn(n2) + perd(k)
                            origen(n1) = Math.Min(origen(n2), 2)
                        Else
                            hn(n2) = hn(n1) - perd(k)
                            origen(n2) = Math.Min(origen(n1), 2)
                        End If
                        cambio = True
                    End If
                Next k
            Loop While cambio
            i = Array.IndexOf(origen, 0, 1)
            If i > 0 Then
                hn(i) = zn(i)
                origen(i) = 3
            End If
        Loop While i > 0
        ' Where a head reached a node twice (a loop or a second fixed head) the pipe keeps the
        ' mismatch.
        For k = 1 To ctramo
            If Lleva(k) Then difH(k) = hn(nudos(k, 1)) - hn(nudos(k, 2)) - perd(k)
        Next k
        ' Fields Form9 does not ask for: nominal head and flow of outlets and valves, nominal head
        ' and flow of one turbine.
        For i = 1 To cnudo
            j = ijoe(i)
            Select Case tnudo(i)
                Case 8, 9, 11, 12
                    ee(j + 5) = hn(i) - zn(i)
                    ee(j + 6) = qn(i)
                Case 25, 26
                    ee(j + 13) = hn(i) - ee(j + 11)
                    ee(j + 14) = qn(i) / ee(j + 1)
            End Select
        Next i
    End Sub

    Private Function Lleva(ByVal k As Integer) As Boolean
        Return TTRAMO(k) <> 3 And TTRAMO(k) <> 4 And TTRAMO(k) <> 7
    End Function

    ''' <summary>
    ''' Head loss of pipe k at qo(k), signed with the flow, by the laws of GarleNo Form8 (ahcp):
    ''' q = k·dh^0.54 (Hazen-Williams), q = k·dh^0.5 (Manning, Darcy-Weisbach with the friction
    ''' factor at this flow), and a local loss coefficient for the other types that carry flow.
    ''' </summary>
    Private Function PerdidaTramo(ByVal k As Integer) As Single
        Dim q As Single = qo(k)
        Dim kt, fric, rugos, diam As Double

        If Not Lleva(k) Then Return 0
        rugos = cc(indice(k))
        diam = dia(indice(k))
        If TTRAMO(k) <> 0 Then
            kt = 1 / Math.Sqrt(rugos / (19.62 * (0.7854 * diam ^ 2) ^ 2))
        Else
            Select Case formula
                Case "H"
                    kt = 3.5834E-06 * rugos / longi(k) ^ 0.54 * (diam * 1000) ^ 2.63 / 1000
                    Return Math.Sign(q) * (Math.Abs(q) / kt) ^ (1 / 0.54)
                Case "M"
                    kt = diam ^ (8 / 3) / (3.208355 * rugos * Math.Sqrt(longi(k)))
                Case Else
                    fric = 0.25 / (Math.Log10(rugos / (3700 * diam) + 5.74 / (Math.Abs(q) / (0.7854 * diam) / 0.000001) ^ 0.9)) ^ 2
                    kt = Math.Sqrt(12.10266 * diam ^ 5 / (fric * longi(k)))
            End Select
        End If
        Return q * Math.Abs(q) / kt ^ 2
    End Function

    ''' <summary>
    ''' Reports the incompatibilities of the initial state. flag comes back non-zero when the
    ''' simulation may go on.
    ''' </summary>
    Public Sub DErrorCH(ByVal LCT As Integer, ByRef flag As Short)
        Dim i, k As Integer
        Dim textos As New List(Of String)

        For i = 1 To cnudo
            Select Case tnudo(i)
                Case 0 To 6, 10, 32, 48
                    If Math.Abs(qn(i)) > 0.00001 Then textos.Add("Възел: " & nudo(i) & vbCrLf & _
                        "Външен дебит " & Format(1000 * qn(i), "N") & " л/с във възел, който не допуска външен дебит.")
            End Select
            If origen(i) = 3 Then textos.Add("Възел: " & nudo(i) & vbCrLf & _
                "Няма възел, който да задава напора (резервоар или помпа). Напорите са пренесени от котата на този възел.")
            If origen(i) = 1 And hn(i) < zn(i) Then textos.Add("Възел: " & nudo(i) & vbCrLf & _
                "Отрицателно налягане " & Format(hn(i) - zn(i), "N") & " м.")
        Next i
        For k = 1 To ctramo
            If Math.Abs(difH(k)) > 0.01 Then textos.Add("Възел: " & nudo(nudos(k, 2)) & vbCrLf & _
                "Несъвместими напори през участък " & Trim(tramo(k)) & " (два зададени напора или затворен контур): разлика " & Format(difH(k), "N") & " м.")
        Next k
        For Each texto As String In textos
            If LCT = 1 Then
                If ShowMsg(texto, "Желаете ли да продължите?", ShowMsgImage.Confirm, "Несъвместимост на началните условия") = DialogResult.No Then
                    flag = 0
                    Exit Sub
                End If
            Else
                ShowMsg(texto, ShowMsgImage.Alert, "Несъвместимост на началните условия")
            End If
        Next
        flag = 1
    End Sub

    ''' <summary>
    ''' Fills h(1..nn) with the initial head of each node as the last calpre1 left it in hn (heads
    ''' are in metres in either unit state).
    ''' </summary>
    Public Sub CalcularHo(ByVal nn As Integer, ByVal nt As Integer, ByVal h() As Single)
        Dim i As Integer
        For i = 1 To nn
            h(i) = hn(i)
        Next i
    End Sub

    ''' <summary>
    ''' The largest L/a (lamaxt) and its pipe (cman), and the largest step count (cstrmax). With no
    ''' valid cstra it proposes the fewest steps at which no wave speed changes by more than 5 %
    ''' (else the one with the smallest largest change), and counts its points into cpunto.
    ''' </summary>
    Public Sub Detcstrmax(ByRef cstrmax As Integer, ByRef lamaxt As Single, ByRef cman As Integer)
        Dim i As Integer
        Dim desv, dmin As Single

        lamaxt = 0
        cman = 0
        For i = 1 To ctramo
            If TTRAMO(i) <> 3 And longi(i) > 0 Then
                If longi(i) / a(indice(i)) > lamaxt Then
                    lamaxt = longi(i) / a(indice(i))
                    cman = i
                End If
            End If
        Next i
        cstrmax = 1000
        Do While cstrmax > 1 And PuntosPara(cstrmax, lamaxt, desv) > dimen
            cstrmax = cstrmax - 1
        Loop
        If cstra = 0 Or cstra > cstrmax Then
            dmin = Single.MaxValue
            For i = 1 To cstrmax
                PuntosPara(i, lamaxt, desv)
                If desv < dmin Then
                    dmin = desv
                    cstra = i
                End If
                If desv <= 0.05 Then Exit For
            Next i
        End If
        cpunto = PuntosPara(cstra, lamaxt, desv)
    End Sub

    ''' <summary>
    ''' Point count of Form2's loop for n steps in lamaxt, and in desv the largest relative change of
    ''' a wave speed.
    ''' </summary>
    Private Function PuntosPara(ByVal n As Integer, ByVal lamaxt As Single, ByRef desv As Single) As Integer
        Dim i, p As Integer
        Dim dt1 As Single = lamaxt / n

        desv = 0
        For i = 1 To ctramo
            If TTRAMO(i) <> 3 Then
                If longi(i) = 0 Then
                    p = 2
                Else
                    p = Fix(longi(i) / (dt1 * a(indice(i))) + 1.5)
                    If p = 1 Then p = 2
                    desv = Math.Max(desv, Math.Abs(longi(i) / (dt1 * (p - 1)) / a(indice(i)) - 1))
                End If
                PuntosPara = PuntosPara + p
            End If
        Next i
    End Function

    ''' <summary>
    ''' Fills the unbound grid g with the columns and rows of t (the pump curve grids of Form9 and
    ''' DatosNodos: Mono's DataGridView drops points typed into the new-row line of a bound grid, or
    ''' ends the program).
    ''' </summary>
    Public Sub LlenarSinEnlace(ByVal g As DataGridView, ByVal t As DataTable)
        For Each c As DataColumn In t.Columns
            g.Columns(g.Columns.Add(c.ColumnName, c.ColumnName)).ValueType = c.DataType
        Next
        For Each r As DataRow In t.Rows
            g.Rows.Add(r.ItemArray)
        Next
        ' Rows.Add fills a row after it is added, when the first one is already current and its
        ' editor open (EditOnEnter), so the editor is shown the value.
        g.RefreshEdit()
    End Sub

    ''' <summary>
    ''' Removes the new-row line of a pump curve grid that holds ten points. While the current cell
    ''' stands in that line, Mono counts it as being added; unless the edit is cancelled first, the
    ''' line never comes back and the last point of the next curve shown is taken for it. A node
    ''' without a curve may have emptied the grid by then.
    ''' </summary>
    Public Sub CerrarFilaNueva(ByVal g As DataGridView)
        If g.CurrentRow?.IsNewRow Then g.CancelEdit()
        g.AllowUserToAddRows = False
    End Sub

End Module
