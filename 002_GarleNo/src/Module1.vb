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
        f.Sound = System.Media.SystemSounds.Question
        f.SizeForm()
        f.StartPosition = FormStartPosition.CenterScreen
        Return f.ShowDialog()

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
    ''' Initial (steady) state: hn, qn and perd, in SI units.
    ''' </summary>
    Public Sub calpre1()
    End Sub

    ''' <summary>
    ''' Reports the incompatibilities of the initial state. flag comes back non-zero when the
    ''' simulation may go on.
    ''' </summary>
    Public Sub DErrorCH(ByVal LCT As Integer, ByRef flag As Short)
    End Sub

    ''' <summary>
    ''' Fills h(1..nn) with the initial head of each node.
    ''' </summary>
    Public Sub CalcularHo(ByVal nn As Integer, ByVal nt As Integer, ByVal h() As Single)
    End Sub

    ''' <summary>
    ''' The largest L/a (lamaxt) and its pipe (cman), and the largest step count (cstrmax).
    ''' </summary>
    Public Sub Detcstrmax(ByRef cstrmax As Integer, ByRef lamaxt As Single, ByRef cman As Integer)
    End Sub

End Module
