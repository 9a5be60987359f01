' Test helper: the child process of MenuTests.IzhodTerminaElPrograma.
Module Programa

    ''' <summary>
    ''' With "salir", starts Form1 and clicks Изход. Exit code 3 means Изход did not end the program.
    ''' </summary>
    Function Main(ByVal args() As String) As Integer
        If args.Length > 0 AndAlso args(0) = "salir" Then
            Principal().MenuItem6.PerformClick()
            Return 3
        End If
        Return 0
    End Function

End Module
