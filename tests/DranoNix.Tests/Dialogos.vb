' Test helper: answers the modal ShowMsg dialogs that the program opens, so that no test hangs.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Dialogos

    ''' <summary>
    ''' Runs accion and answers every ShowMsg dialog it opens with respuesta. Returns the message
    ''' texts in the order they were shown.
    ''' </summary>
    Function Responder(ByVal accion As Action, Optional ByVal respuesta As DialogResult = DialogResult.OK) As List(Of String)
        Dim textos As New List(Of String)
        Dim reloj As New Timer()
        reloj.Interval = 30
        AddHandler reloj.Tick, Sub()
                                   For Each f As ShowMsgForm In Application.OpenForms.OfType(Of ShowMsgForm)().ToList()
                                       If f.Visible AndAlso f.DialogResult = DialogResult.None Then
                                           textos.Add(f.TextLabel.Text)
                                           f.DialogResult = respuesta
                                       End If
                                   Next
                               End Sub
        reloj.Start()
        Try
            accion()
        Finally
            reloj.Stop()
            reloj.Dispose()
        End Try
        Return textos
    End Function

    ''' <summary>
    ''' Form1 as the program starts it: shown, so that Form1_Load fills the preset network. Form1_Load
    ''' runs once a process in the program; here the module state it expects is put back first.
    ''' </summary>
    Function Principal() As Form1
        ReDim rmax(40), rmin(40)
        t = 0
        cstra = 0
        dt = 0
        lista.Clear()
        Dim f As New Form1()
        f.WindowState = FormWindowState.Normal
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Sub Cerrar()
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' A click on the value cell of row fila of a grid, as the mouse gives it.
    ''' </summary>
    Sub Clic(ByVal g As DataGridView, ByVal fila As Integer)
        GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(g, {New DataGridViewCellEventArgs(1, fila)})
    End Sub

    ''' <summary>
    ''' Leaving Form9's detail grid, which writes its rows into the node's block of ee.
    ''' </summary>
    Sub DejarDetalles(ByVal f As Form9)
        GetType(Form9).GetMethod("DataGridView2_Leave", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(f, {Nothing, EventArgs.Empty})
    End Sub

End Module
