''' <summary>
''' The modal dialog of ShowMsg: a picture, the message, an optional question and up to three
''' buttons that ShowMsg fills in.
''' </summary>
Public Class ShowMsgForm

    ''' <summary>
    ''' Played when the dialog is shown.
    ''' </summary>
    Public Sound As System.Media.SystemSound

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Fits the dialog to its text: the question under the message, the visible buttons in a row
    ''' at the bottom right.
    ''' </summary>
    Public Sub SizeForm()
        Dim ancho, alto, x As Integer
        Dim b As Button

        QuestionTextLabel.Location = New Point(TextLabel.Left, TextLabel.Bottom + 10)
        ancho = Math.Max(TextLabel.Right, QuestionTextLabel.Right) + 12
        alto = Math.Max(MessagePictureBox.Bottom, QuestionTextLabel.Bottom) + 12
        x = 0
        For Each b In New Button() {Button3, Button2, Button1}
            If b.Visible Then x = x + b.Width + 8
        Next
        ancho = Math.Max(ancho, x + 12)
        x = ancho - 12
        For Each b In New Button() {Button3, Button2, Button1}
            If b.Visible Then
                b.Location = New Point(x - b.Width, alto)
                x = x - b.Width - 8
            End If
        Next
        Me.ClientSize = New Size(ancho, alto + Button1.Height + 12)
    End Sub

    Private Sub ShowMsgForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If Not Sound Is Nothing Then Sound.Play()
    End Sub

End Class
