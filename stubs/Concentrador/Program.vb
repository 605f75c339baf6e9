' STAND-IN: starts the close concentrator stand-in (not part of the product).
Module Program
    ''' <summary>
    ''' mono Concentrador.exe [--puerto N]: serves ServicioCierre.Url(N) (default port 8733)
    ''' until the process is stopped.
    ''' </summary>
    Sub Main(ByVal Argumentos() As String)
        Dim Puerto As Integer = 8733
        For i As Integer = 0 To Argumentos.Length - 2
            If Argumentos(i) = "--puerto" Then Puerto = CInt(Argumentos(i + 1))
        Next
        ServicioCierre.Iniciar(Puerto)
        Console.Error.WriteLine("CONCENTRADOR STAND-IN EN " & ServicioCierre.Url(Puerto))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
