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
    ''' Fits the dialog to its text: the question under the message, the buttons in a row at the
    ''' bottom right, Button1 rightmost (a hidden button leaves its slot empty).
    ''' </summary>
    Public Sub SizeForm()
        Dim ancho, alto As Integer

        TextLabel.Size = TextLabel.GetPreferredSize(New Size(560, 0))
        QuestionTextLabel.Location = New Point(TextLabel.Left, TextLabel.Bottom + 10)
        QuestionTextLabel.Size = QuestionTextLabel.GetPreferredSize(New Size(560, 0))
        ancho = Math.Max(Math.Max(TextLabel.Right, QuestionTextLabel.Right), 3 * (Button1.Width + 8)) + 12
        alto = Math.Max(MessagePictureBox.Bottom, QuestionTextLabel.Bottom) + 12
        Button1.Location = New Point(ancho - 12 - Button1.Width, alto)
        Button2.Location = New Point(Button1.Left - 8 - Button2.Width, alto)
        Button3.Location = New Point(Button2.Left - 8 - Button3.Width, alto)
        Me.ClientSize = New Size(ancho, alto + Button1.Height + 12)
    End Sub

    Private Sub ShowMsgForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If Not Sound Is Nothing Then Sound.Play()
    End Sub

End Class
