''' <summary>
''' General data of the project, printed by Form1.generali. OK writes the fields back, Отказ leaves
''' them as they were.
''' </summary>
Public Class Form12

    Private Sub Form12_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBox1.Text = proy1
        TextBox2.Text = proy2
        TextBox3.Text = varia
        TextBox4.Text = fecha
        TextBox5.Text = obser
        Label6.Text = "ФАЙЛ: " & Nombre
        Label7.Text = "Брой възли: " & Format(cnudo, "####0") & "  Брой участъци: " & Format(ctramo, "####0")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        proy1 = TextBox1.Text
        proy2 = TextBox2.Text
        varia = TextBox3.Text
        fecha = TextBox4.Text
        obser = TextBox5.Text
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
