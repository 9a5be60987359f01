''' <summary>
''' Подготовка > Продължителност и визуализация. Sets the route lista (signed pipe numbers: +k runs
''' nudos(k,1) to nudos(k,2), -k the reverse), the nodes to plot nimpi (packed from slot 1, inn of
''' them), the duration tfinal and the live view vista of the run. OK writes them, Отказ leaves them.
''' </summary>
Public Class Form5

    ''' <summary>
    ''' The defaults Form6 runs with when Form5 was never accepted: the chain 1..ctramo as the route,
    ''' node 1 to plot, two wave passes along the route (s, whole seconds) and the head line.
    ''' </summary>
    Public Shared Sub Predeterminar()
        Dim k As Integer
        If lista.Count = 0 Then
            For k = 1 To ctramo
                lista.AddLast(k)
            Next
        End If
        If nimpi(1) = 0 Then
            nimpi(1) = 1
            inn = 1
        End If
        If tfinal <= 0 Then
            For Each k In lista
                tfinal = tfinal + 2 * longi(Math.Abs(k)) / a(indice(Math.Abs(k)))
            Next
            tfinal = Math.Ceiling(tfinal)
        End If
        If vista = 0 Then vista = 3
    End Sub

    Private Sub Form5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Me.Text = Me.Text + " - " + Nombre
        Predeterminar()
        TextBox1.Text = String.Join(" ", lista)
        For i = 1 To cnudo
            CheckedListBox1.Items.Add(nudo(i), Array.IndexOf(nimpi, i) > 0)
        Next
        TextBox2.Text = Str(tfinal)
        RadioButton1.Checked = (vista = 3)
        RadioButton2.Checked = (vista = 4)
    End Sub

    ''' <summary>
    ''' Checks everything before writing anything: each entry a pipe, each one starting at the node
    ''' where the one before ends, one to 14 nodes, a duration above zero.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim ruta As New List(Of Integer)
        Dim k, i As Integer
        Dim error1 As String = ""

        For Each s As String In TextBox1.Text.Split({" "c, ","c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
            If Not Integer.TryParse(s, k) OrElse k = 0 OrElse Math.Abs(k) > ctramo Then
                error1 = "Няма участък № " & s & "."
            ElseIf ruta.Count > 0 AndAlso NudoInicial(k) <> NudoFinal(ruta(ruta.Count - 1)) Then
                error1 = "Участък " & s & " не продължава траекторията."
            End If
            If error1 <> "" Then Exit For
            ruta.Add(k)
        Next
        If error1 = "" And ruta.Count = 0 Then error1 = "Няма участъци в траекторията."
        If error1 = "" And (CheckedListBox1.CheckedIndices.Count = 0 Or CheckedListBox1.CheckedIndices.Count > 14) Then
            error1 = "Изберете от 1 до 14 възела за визуализация."
        End If
        If error1 = "" And Val(TextBox2.Text) <= 0 Then error1 = "Продължителността трябва да е над 0 с."
        If error1 <> "" Then
            ShowMsg(error1, ShowMsgImage.Alert, "Грешка в данните")
            Exit Sub
        End If

        lista.Clear()
        For Each k In ruta
            lista.AddLast(k)
        Next
        For i = 1 To 14
            nimpi(i) = 0
        Next
        inn = 0
        For Each i In CheckedListBox1.CheckedIndices
            inn = inn + 1
            nimpi(inn) = i + 1
        Next
        tfinal = Val(TextBox2.Text)
        If RadioButton2.Checked Then vista = 4 Else vista = 3
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The node where route entry k starts and the one where it ends.
    ''' </summary>
    Private Function NudoInicial(ByVal k As Integer) As Integer
        If k > 0 Then Return nudos(k, 1) Else Return nudos(-k, 2)
    End Function

    Private Function NudoFinal(ByVal k As Integer) As Integer
        If k > 0 Then Return nudos(k, 2) Else Return nudos(-k, 1)
    End Function

End Class
