Public Class MenuTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Cerrar()
    End Sub

    <Fact>
    Public Sub ArchivoMuestraElAvisoDeDemo()
        Dim f As Form1 = Principal()
        For Each m As MenuItem In {f.MenuItem2, f.MenuItem3, f.MenuItem4, f.MenuItem5}
            Dim textos As List(Of String) = Responder(Sub() m.PerformClick())
            Assert.Equal(1, textos.Count)
            Assert.Contains("демонстративна версия", textos(0))
        Next
    End Sub

End Class
