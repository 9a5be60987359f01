Partial Class ShowMsgForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MessagePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents TextLabel As System.Windows.Forms.Label
    Friend WithEvents QuestionTextLabel As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.MessagePictureBox = New System.Windows.Forms.PictureBox
        Me.TextLabel = New System.Windows.Forms.Label
        Me.QuestionTextLabel = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'MessagePictureBox
        '
        Me.MessagePictureBox.Location = New System.Drawing.Point(12, 12)
        Me.MessagePictureBox.Name = "MessagePictureBox"
        Me.MessagePictureBox.Size = New System.Drawing.Size(32, 32)
        Me.MessagePictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'TextLabel
        '
        Me.TextLabel.Location = New System.Drawing.Point(56, 12)
        Me.TextLabel.MaximumSize = New System.Drawing.Size(560, 0)
        Me.TextLabel.Name = "TextLabel"
        '
        'QuestionTextLabel
        '
        Me.QuestionTextLabel.MaximumSize = New System.Drawing.Size(560, 0)
        Me.QuestionTextLabel.Name = "QuestionTextLabel"
        '
        'Button1
        '
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(90, 28)
        Me.Button1.TabIndex = 0
        '
        'Button2
        '
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(90, 28)
        Me.Button2.TabIndex = 1
        '
        'Button3
        '
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(90, 28)
        Me.Button3.TabIndex = 2
        '
        'ShowMsgForm
        '
        Me.ClientSize = New System.Drawing.Size(320, 120)
        Me.Controls.Add(Me.MessagePictureBox)
        Me.Controls.Add(Me.TextLabel)
        Me.Controls.Add(Me.QuestionTextLabel)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ShowMsgForm"
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
