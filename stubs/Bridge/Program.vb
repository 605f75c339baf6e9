' STAND-IN: starts the bridge host stand-in (not part of the product).
Module Program
    ''' <summary>
    ''' mono Bridge.exe [--puerto N] [--empcod E] [--termcod T] [--puerto-impresion N]
    ''' [--carpeta DIR]: listens on 127.0.0.1 until the process is stopped: the USB bridge by
    ''' default on 2986, for the terminal E/T (default EMP1/T0001) that it hosts, and the print
    ''' bridge by default on 2987, the port that a print port of 0 selects, printing into
    ''' ./Impresiones.
    ''' </summary>
    Sub Main(ByVal Argumentos() As String)
        Dim EmpCod As String = Argumento(Argumentos, "--empcod", "EMP1")
        Dim TermCod As String = Argumento(Argumentos, "--termcod", "T0001")
        Dim Bridge As New ServidorBridgeUSB(CInt(Argumento(Argumentos, "--puerto", "2986")), EmpCod, TermCod, New Terminal.Terminal())
        Bridge.Iniciar()
        Console.Error.WriteLine("BRIDGE USB STAND-IN ESCUCHANDO EN 127.0.0.1:" & Bridge.Puerto & " PARA EL TERMINAL " & EmpCod & "/" & TermCod)
        Dim Carpeta As String = Argumento(Argumentos, "--carpeta", IO.Path.Combine(Environment.CurrentDirectory, "Impresiones"))
        Call New ServidorImpresion(CInt(Argumento(Argumentos, "--puerto-impresion", "2987")), Carpeta).Iniciar()
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' The value after Nombre in the arguments, or PorDefecto when it is not there.
    ''' </summary>
    Private Function Argumento(ByVal Argumentos() As String, ByVal Nombre As String, ByVal PorDefecto As String) As String
        For i As Integer = 0 To Argumentos.Length - 2
            If Argumentos(i) = Nombre Then Return Argumentos(i + 1)
        Next
        Return PorDefecto
    End Function
End Module
